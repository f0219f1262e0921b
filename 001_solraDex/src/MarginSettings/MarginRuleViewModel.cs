/*
 * Builds the two bindable lists behind a margin-rule view: each instance deserializes the shared
 * ConfigurationText into a Configuration, copies its MarginRule items into one
 * ObservableCollection, and copies the OperatorChoice values into another.
 */
using System.Collections.ObjectModel;

namespace MarginSettings
{
    class MarginRuleViewModel
    {
        /// <summary>
        /// Runs once, before first use of the class, so every instance parses the same text unless
        /// ConfigurationText is reassigned before construction.
        /// </summary>
        static MarginRuleViewModel() { ConfigurationText = StringTable.StringTable.e6FBeOXFMA(22728); }
        public static string ConfigurationText;

        #region MarginRules

        ObservableCollection<MarginRule> marginRules;
        public ObservableCollection<MarginRule> MarginRules { get { return marginRules; } set { marginRules = value; } }

        #endregion MarginRules

        #region Operators

        ObservableCollection<OperatorChoice> operators;
        public ObservableCollection<OperatorChoice> Operators { get { return operators; } set { operators = value; } }

        #endregion Operators
        public MarginRuleViewModel()
        {
            Configuration configuration = Configuration.Deserialize(ConfigurationText);
            // Copying into an ObservableCollection lets bound views see later adds and removes.
            MarginRules = new ObservableCollection<MarginRule>();
            foreach (MarginRule mr in configuration.MarginRules)
            {
                MarginRules.Add(mr);
            }
            Operators = new ObservableCollection<OperatorChoice>();
            foreach (OperatorChoice oc in OperatorChoice.GetOperatorChoices())
            {
                Operators.Add(oc);
            }
        }

        public void Refresh()
        {
        }
    }
}
