/*
 * Limits a string property to the names of the encodings the runtime reports through
 * Encoding.GetEncodings. Because the values are exclusive, a designer offers only these names as a
 * fixed list.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;

namespace Brilerex.Utilities.DataExport
{
    internal class EncodingTypeConverter : StringConverter
    {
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
            List<string> encodings = new List<string>();
            foreach (EncodingInfo encodingInfo in Encoding.GetEncodings())
            {
                encodings.Add(encodingInfo.Name);
            }
            // The list is rebuilt on each call.
            return new StandardValuesCollection(encodings.ToArray());
        }
    }
}
