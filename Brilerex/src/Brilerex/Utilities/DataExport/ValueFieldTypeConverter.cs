/*
 * Offers the strings in ValueFields as the only allowed values for a string property.
 */
using System.ComponentModel;

namespace Brilerex.Utilities.DataExport
{
    internal class ValueFieldTypeConverter : StringConverter
    {
        /// <summary>
        /// Static, so shared by every instance. It stays empty until other code assigns it, and it
        /// is read afresh on each GetStandardValues call.
        /// </summary>
        public static string[] ValueFields = new string[0];

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            return new StandardValuesCollection(ValueFields);
        }
    }
}
