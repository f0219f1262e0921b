using CuboidModels;
using CuboidPacking;
using System.Collections.Generic;

namespace Boxes
{
    /// <summary>
    /// Wraps the packer's box list with two views: one for the plain box list and one grouped.
    /// Every change to the list is followed by refreshing all three views so the screen matches the
    /// data.
    /// </summary>
    internal class BoxCollectionView
    {
        private CuboidPacker _packer;

        /// <summary>
        /// Loads the packer's boxes and makes the box view over them and the view grouped by
        /// GroupDesc.
        /// </summary>
        public BoxCollectionView()
        {
            _packer = new CuboidPacker();
            _packer.LoadCuboidsFromFile("");
            SetBoxView(new System.Windows.Data.ListCollectionView(_packer.GetAllCuboids()));
            GroupedBoxes = new System.Windows.Data.ListCollectionView(_packer.GetAllCuboids());
            GroupedBoxes.GroupDescriptions.Add(new System.Windows.Data.PropertyGroupDescription("GroupDesc"));
        }
        System.ComponentModel.ICollectionView _boxView;
        public System.ComponentModel.ICollectionView GetBoxView()
        {
            return _boxView;
        }
        public void SetBoxView(System.ComponentModel.ICollectionView value)
        {
            _boxView = value;
        }
        System.ComponentModel.ICollectionView _GroupedBoxes;
        public System.ComponentModel.ICollectionView GroupedBoxes
        {
            get
            {
                return _GroupedBoxes;
            }
            set
            {
                _GroupedBoxes = value;
            }
        }

        /// <summary>
        /// Empties the list first, then reloads from an empty file name, and only then refreshes
        /// the default view, the box view and the grouped view, in that order. Both views must
        /// already be set, or the refresh calls throw.
        /// </summary>
        public void ClearAllBoxes()
        {
            _packer.GetAllCuboids().Clear();
            _packer.LoadCuboidsFromFile("");
            System.Windows.Data.CollectionViewSource.GetDefaultView(_packer.GetAllCuboids()).Refresh();
            GetBoxView().Refresh();
            GroupedBoxes.Refresh();
        }

        /// <summary>
        /// Sets the comparison mode to zero before removing, because Remove finds the box through
        /// the cuboid's equality check. The views are refreshed only when a box was actually
        /// removed, and the result tells the caller whether it was found.
        /// </summary>
        public bool TryRemoveBox(Cuboid box)
        {
            Cuboid.comparisonMode = 0;
            bool success = _packer.GetAllCuboids().Remove(box);
            if (success)
            {
                System.Windows.Data.CollectionViewSource.GetDefaultView(_packer.GetAllCuboids()).Refresh();
                GetBoxView().Refresh();
                GroupedBoxes.Refresh();
            }
            return success;
        }
        /// <summary>
        /// Unlike TryRemoveBox, this leaves the comparison mode as it is and always refreshes the
        /// views, even when the box was not in the list.
        /// </summary>
        public void RemoveBox(Cuboid box)
        {
            _packer.GetAllCuboids().Remove(box);
            System.Windows.Data.CollectionViewSource.GetDefaultView(_packer.GetAllCuboids()).Refresh();
            GetBoxView().Refresh();
            GroupedBoxes.Refresh();
        }
        /// <summary>
        /// Returns a new list holding every box whose MultiDepthBox equals the given group number.
        /// When no box matches, the list is empty.
        /// </summary>
        public List<Cuboid> FindBoxesByDepth(int MultiDepthBoxNo)
        {
            return _packer.GetAllCuboids().FindAll(x => x.MultiDepthBox == MultiDepthBoxNo);
        }




    }
}
