using System.Collections.Generic;

namespace MarginSettings
{
    /// <summary>
    /// One comparison operator offered for a margin rule's Criteria and Andcriteria.
    /// </summary>
    class OperatorChoice
    {
        public string Operator { get; set; }

        /// <summary>
        /// The operators Configuration.Compare knows.
        /// </summary>
        public static List<OperatorChoice> GetOperatorChoices()
        {
            List<OperatorChoice> choices = new List<OperatorChoice>();
            foreach (string op in new[] { "=", "<>", ">", ">=", "<", "<=" })
            {
                choices.Add(new OperatorChoice { Operator = op });
            }
            return choices;
        }
    }
}
