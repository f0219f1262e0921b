/*
 * Records where one cuboid sits, as X, Y and Z positions plus a primary and a secondary cuboid.
 * Each is set and read through plain get and set methods with no checks or notification, and
 * cuboids are held by reference. Positions start at zero and both cuboids at null until set.
 */
using CuboidModels;

namespace Placements
{
    internal class CuboidPlacement
    {
        public float GetPositionX()
        {
            return this.positionX;
        }

        public void SetPositionX(float value)
        {
            this.positionX = value;
        }

        public float GetPositionY()
        {
            return this.positionY;
        }

        public void SetPositionY(float value)
        {
            this.positionY = value;
        }

        public float GetPositionZ()
        {
            return this.positionZ;
        }

        public void SetPositionZ(float value)
        {
            this.positionZ = value;
        }

        internal Cuboid GetCuboid()
        {
            return this.cuboid;
        }

        internal void SetCuboid(Cuboid value)
        {
            this.cuboid = value;
        }

        internal Cuboid GetSecondaryCuboid()
        {
            return this.secondaryCuboid;
        }

        internal void SetSecondaryCuboid(Cuboid value)
        {
            this.secondaryCuboid = value;
        }

        private float positionX;

        private float positionY = 0f;

        private float positionZ;

        private Cuboid cuboid;

        /// <summary>
        /// This may stay null; nothing here requires a secondary cuboid.
        /// </summary>
        private Cuboid secondaryCuboid;
    }
}
