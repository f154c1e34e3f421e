using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Xml;
using System.Xml.XPath;
using System.Globalization;
using Brilerex.Common.Filtering;

namespace Brilerex.Utilities.DataExport
{
    /// <summary>
    /// Defines the style to apply to the exported field.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    [ComVisible(false)]
    public sealed class ExportStyle : ExpandableObjectConverter, IDisposable, ICustomTypeDescriptor
    {
        /// <summary>
        /// Defaults are 15 characters, right alignment and 10-point Arial, black on white, and
        /// Create falls back to them for missing elements.
        /// </summary>
        private int width = 15;
        private string formatString = string.Empty;
        private TextAlign alignment = TextAlign.Right;
        private Font fieldFont = new Font("Arial", 10);
        private Color foreColor = Color.Black;
        private Color backColor = Color.White;

        private bool quoted;
        private ExportFieldXmlStyleType xmlStyle;

        /// <summary>
        /// The constructor is private, so instances are made only through Create or Default.
        /// </summary>
        private ExportStyle()
        {
        }

        /// <summary>
        /// Creates the export style from the given style element.
        /// </summary>
        /// <param name="fieldStyleElement">The field style element.</param>
        public static ExportStyle Create(IXPathNavigable fieldStyleElement)
        {
            if (fieldStyleElement == null)
            {
                throw new ArgumentNullException("fieldStyleElement");
            }
            ExportStyle style = null;
            XPathNavigator nav = fieldStyleElement.CreateNavigator();
            // An element not named "Style" makes Create return null, not throw.
            if (nav.Name == "Style")
            {
                string fontFamily = "Arial";
                float fontSize = 10.0f;
                GraphicsUnit fontUnit = GraphicsUnit.Point;
                bool isBold = false;
                byte gdiCharSet = 1;
                bool isVertical = false;
                bool isItalic = false;
                bool isStrikeout = false;
                bool isUnderline = false;
                
                style = new ExportStyle();
                // Child elements are read in any order; unknown names are ignored, and a repeated
                // element overwrites the earlier value.
                if (nav.MoveToFirstChild())
                {
                    do
                    {
                        switch (nav.Name)
                        {
                            case "Width":
                                // On a failed parse TryParse sets the width to 0, and both 0 and a
                                // missing value become the default 15; negative values are kept.
                                int.TryParse(nav.Value, out style.width);
                                if (style.width == 0)
                                {
                                    style.width = 15;
                                }
                                break;
                            case "Quoted":
                                // An unparsable value sets quoted to false.
                                bool.TryParse(nav.Value, out style.quoted);
                                break;
                            case "Format":
                                style.formatString = nav.Value;
                                break;
                            case "TextAlign":
                                if(!string.IsNullOrEmpty(nav.Value))
                                {
                                    try
                                    {
                                        // Enum.Parse is case-sensitive here, so a differently
                                        // cased name falls back to Right.
                                        style.alignment = (TextAlign)Enum.Parse(typeof(TextAlign), nav.Value);
                                    }
                                    catch (ArgumentNullException)
                                    {
                                        style.alignment = TextAlign.Right;
                                    }
                                    catch (ArgumentException)
                                    {
                                        style.alignment = TextAlign.Right;
                                    }
                                }
                                break;
                            case "XmlType":
                                try
                                {
                                    // XmlType is parsed even when empty, which throws
                                    // ArgumentException and falls back to Attribute.
                                    style.XmlStyle = (ExportFieldXmlStyleType)Enum.Parse(typeof(ExportFieldXmlStyleType), nav.Value);
                                }
                                catch (ArgumentNullException)
                                {
                                    style.XmlStyle = ExportFieldXmlStyleType.Attribute;
                                }
                                catch (ArgumentException)
                                {
                                    style.XmlStyle = ExportFieldXmlStyleType.Attribute;
                                }
                                break;
                            case "FontFamily":
                                if (!string.IsNullOrEmpty(nav.Value))
                                {
                                    fontFamily = nav.Value;
                                }
                                break;
                            case "FontSize":
                                // The size is parsed with the invariant culture to match how
                                // AddToXml writes it; a failed parse or 0 becomes 10.
                                float.TryParse(nav.Value, NumberStyles.Float, CultureInfo.InvariantCulture, out fontSize);
                                if (0.0f == fontSize)
                                {
                                    fontSize = 10.0f;
                                }
                                break;
                            case "FontUnit":
                                try
                                {
                                    fontUnit = (GraphicsUnit) Enum.Parse(typeof (GraphicsUnit), nav.Value);
                                }
                                catch (ArgumentNullException)
                                {
                                    fontUnit = GraphicsUnit.Point;
                                }
                                catch (ArgumentException)
                                {
                                    fontUnit = GraphicsUnit.Point;
                                }
                                break;
                            case "Bold":
                                bool.TryParse(nav.Value, out isBold);
                                break;
                            case "GdiCharset":
                            // Both spellings are accepted; AddToXml writes "GdiCharSet".
                            case "GdiCharSet":
                                // A failed parse sets the charset to 0, not the default 1.
                                byte.TryParse(nav.Value, out gdiCharSet);
                                break;
                            case "GdiVerticalFont":
                                bool.TryParse(nav.Value, out isVertical);
                                break;
                            case "Italic":
                                bool.TryParse(nav.Value, out isItalic);
                                break;
                            case "Strikeout":
                                bool.TryParse(nav.Value, out isStrikeout);
                                break;
                            case "Underline":
                                bool.TryParse(nav.Value, out isUnderline);
                                break;
                            case "ForeColor":
                                try
                                {
                                    // Color.FromName does not throw for an unknown name; it
                                    // returns a color with zero ARGB values, so the catch branches
                                    // are reached only for exceptions it raises. A color without a
                                    // known name is written as its hex ARGB value and read back as such.
                                    style.foreColor = FromXmlName(nav.Value);
                                }
                                catch (ArgumentNullException)
                                {
                                    style.foreColor = System.Drawing.Color.Black;
                                }
                                catch (ArgumentException)
                                {
                                    style.foreColor = System.Drawing.Color.Black;
                                }
                                break;
                            case "BackColor":
                                try
                                {
                                    style.backColor = FromXmlName(nav.Value);
                                }
                                catch (ArgumentNullException)
                                {
                                    // The fallback for a back color that cannot be read is black,
                                    // not the white used by default.
                                    style.backColor = System.Drawing.Color.Black;
                                }
                                catch (ArgumentException)
                                {
                                    style.backColor = System.Drawing.Color.Black;
                                }
                                break;
                            default:
                                break;
                        }
                    } while (nav.MoveToNext());
                }
                FontStyle fs = FontStyle.Regular;
                if (isBold)
                {
                    fs |= FontStyle.Bold;
                }
                if (isItalic)
                {
                    fs |= FontStyle.Italic;
                }
                if (isUnderline)
                {
                    fs |= FontStyle.Underline;
                }
                if (isStrikeout)
                {
                    fs |= FontStyle.Strikeout;
                }
                // The font is built once, after all elements are read, so the font parts can
                // appear in any order. The default font it replaces is released.
                style.fieldFont.Dispose();
                style.fieldFont = new Font(fontFamily, fontSize, fs, fontUnit, gdiCharSet, isVertical);
            }
            return style;
        }

        /// <summary>
        /// The color of a name that AddToXml wrote: a known color name, or the hex ARGB value that
        /// Color.Name gives for any other color.
        /// </summary>
        private static Color FromXmlName(string name)
        {
            Color color = Color.FromName(name);
            int argb;
            if (!color.IsKnownColor && int.TryParse(name, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
            {
                color = Color.FromArgb(argb);
            }
            return color;
        }

        /// <summary>
        /// Gets the default field style.
        /// </summary>
        /// <value>The default field style.</value>
        public static ExportStyle Default
        {
            get
            {
                // Each call returns a new instance, so changing the result never affects other
                // fields.
                return new ExportStyle();
            }
        }

        /// <summary>
        /// Gets or sets the width of the field.
        /// </summary>
        /// <value>The width of the field.</value>
        [LocalizedProperty("propWidth", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propWidthDescription")]
        public int Width
        {
            get
            {
                return width;
            }
            set
            {
                width = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the field is quoted.
        /// </summary>
        /// <value><c>true</c> if the field is quoted; otherwise, <c>false</c>.</value>
        [LocalizedProperty("propQuoted", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propQuotedDescription")]
        public bool Quoted
        {
            get
            {
                return quoted;
            }
            set
            {
                quoted = value;
            }
        }

        /// <summary>
        /// Gets or sets the format string.
        /// </summary>
        /// <value>The format string.</value>
        [LocalizedProperty("propFormatString", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propFormatStringDescription")]
        public string FormatString
        {
            get
            {
                return formatString;
            }
            set
            {
                formatString = value;
            }
        }

        /// <summary>
        /// Gets or sets the alignment.
        /// </summary>
        /// <value>The alignment.</value>
        [LocalizedProperty("propAlignment", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propAlignmentDescription")]
        public TextAlign Alignment
        {
            get
            {
                return alignment;
            }
            set
            {
                alignment = value;
            }
        }

        /// <summary>
        /// Gets or sets the field font.
        /// </summary>
        /// <value>The field font.</value>
        [LocalizedProperty("propFieldFont", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propFieldFontDescription")]
        public Font FieldFont
        {
            get
            {
                return fieldFont;
            }
            set
            {
                fieldFont = value;
            }
        }

        /// <summary>
        /// Gets or sets the XML style type.
        /// </summary>
        /// <value>The XML style type.</value>
        [LocalizedProperty("propXmlStyle", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propXmlStyleDescription")]
        public ExportFieldXmlStyleType XmlStyle
        {
            get
            {
                return xmlStyle;
            }
            set
            {
                xmlStyle = value;
            }
        }

        /// <summary>
        /// Gets or sets the color of the fore.
        /// </summary>
        /// <value>The color of the fore.</value>
        [LocalizedProperty("propForeColor", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propForeColorDescription")]
        public Color ForeColor
        {
            get
            {
                return foreColor;
            }
            set
            {
                foreColor = value;
            }
        }

        /// <summary>
        /// Gets or sets the color of the back.
        /// </summary>
        /// <value>The color of the back.</value>
        [LocalizedProperty("propBackColor", StringTableName = "Brilerex.Utilities.DataExport.StringTable", Description = "propBackColorDescription")]
        public Color BackColor
        {
            get
            {
                return backColor;
            }
            set
            {
                backColor = value;
            }
        }
        
        /// <summary>
        /// Returns a <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.String"></see> that represents the current <see cref="T:System.Object"></see>.
        /// </returns>
        public override string ToString()
        {
            return "Export field style.";
        }

        /// <summary>
        /// Adds to XML.
        /// </summary>
        /// <param name="writer">The writer.</param>
        public void AddToXml(XmlWriter writer)
        {
            if (writer != null)
            {
                writer.WriteStartElement("Style");
                // The element names written here are the ones Create reads back, so renaming
                // either side breaks round-tripping.
                writer.WriteElementString("Width", width.ToString(CultureInfo.InvariantCulture));
                writer.WriteElementString("TextAlign", alignment.ToString());
                // bool.ToString gives "True" or "False", which bool.TryParse reads back regardless
                // of case.
                writer.WriteElementString("Quoted", quoted.ToString());
                writer.WriteElementString("Format", formatString);
                writer.WriteElementString("XmlType", xmlStyle.ToString());
                writer.WriteElementString("FontFamily", fieldFont.FontFamily.Name);
                writer.WriteElementString("FontSize", this.FieldFont.Size.ToString(CultureInfo.InvariantCulture));
                writer.WriteElementString("FontUnit", fieldFont.Unit.ToString());
                writer.WriteElementString("Bold", this.FieldFont.Bold.ToString(CultureInfo.InvariantCulture));
                writer.WriteElementString("GdiCharSet", this.FieldFont.GdiCharSet.ToString(CultureInfo.InvariantCulture));
                writer.WriteElementString("GdiVerticalFont", this.FieldFont.GdiVerticalFont.ToString());
                writer.WriteElementString("Italic", this.FieldFont.Italic.ToString());
                writer.WriteElementString("Strikeout", this.FieldFont.Strikeout.ToString());
                writer.WriteElementString("Underline", this.FieldFont.Underline.ToString());
                // Color names are written by Name; for a color that is not a known name this is a
                // hex ARGB string, which FromXmlName turns back into the same color.
                writer.WriteElementString("ForeColor", this.ForeColor.Name);
                writer.WriteElementString("BackColor", this.BackColor.Name);
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Releases all resource used by this <see cref="T:System.Drawing.Font"></see>.
        /// </summary>
        public void Dispose()
        {
            // The font is owned by this style, so a style that is disposed must not hand out its
            // FieldFont afterwards.
            this.fieldFont.Dispose();
        }
        #region ICustomTypeDescriptor Members

        private PropertyDescriptorCollection localizedProperties;

        /// <summary>
        /// Returns a collection of custom attributes for this instance of a component.
        /// </summary>
        /// <returns>
        /// An <see cref="T:System.ComponentModel.AttributeCollection"></see> containing the attributes for this object.
        /// </returns>
        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        /// <summary>
        /// Returns the class name of this instance of a component.
        /// </summary>
        /// <returns>
        /// The class name of the object, or null if the class does not have a name.
        /// </returns>
        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }

        /// <summary>
        /// Returns the name of this instance of a component.
        /// </summary>
        /// <returns>
        /// The name of the object, or null if the object does not have a name.
        /// </returns>
        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        /// <summary>
        /// Returns a type converter for this instance of a component.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.ComponentModel.TypeConverter"></see> that is the converter for this object, or null if there is no <see cref="T:System.ComponentModel.TypeConverter"></see> for this object.
        /// </returns>
        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }
    
        /// <summary>
        /// Returns the default event for this instance of a component.
        /// </summary>
        /// <returns>
        /// An <see cref="T:System.ComponentModel.EventDescriptor"></see> that represents the default event for this object, or null if this object does not have events.
        /// </returns>
        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        /// <summary>
        /// Returns the default property for this instance of a component.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.ComponentModel.PropertyDescriptor"></see> that represents the default property for this object, or null if this object does not have properties.
        /// </returns>
        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        /// <summary>
        /// Returns the events for this instance of a component using the specified attribute array as a filter.
        /// </summary>
        /// <param name="attributes">An array of type <see cref="T:System.Attribute"></see> that is used as a filter.</param>
        /// <returns>
        /// An <see cref="T:System.ComponentModel.EventDescriptorCollection"></see> that represents the filtered events for this component instance.
        /// </returns>
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        /// <summary>
        /// Returns an editor of the specified type for this instance of a component.
        /// </summary>
        /// <param name="editorBaseType">A <see cref="T:System.Type"></see> that represents the editor for this object.</param>
        /// <returns>
        /// An <see cref="T:System.Object"></see> of the specified type that is the editor for this object, or null if the editor cannot be found.
        /// </returns>
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        /// <summary>
        /// Returns the events for this instance of a component.
        /// </summary>
        /// <returns>
        /// An <see cref="T:System.ComponentModel.EventDescriptorCollection"></see> that represents the events for this component instance.
        /// </returns>
        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        /// <summary>
        /// Returns the properties for this instance of a component.
        /// </summary>
        /// <returns>
        /// A <see cref="T:System.ComponentModel.PropertyDescriptorCollection"></see> that represents the properties for this component instance.
        /// </returns>
        public PropertyDescriptorCollection GetProperties()
        {
            // The wrapped descriptors are built once and cached, so later calls return the same
            // collection.
            if(localizedProperties == null)
            {
                PropertyDescriptorCollection originalProps = TypeDescriptor.GetProperties(this, true);
                localizedProperties = new PropertyDescriptorCollection(null);
                foreach (PropertyDescriptor pd in originalProps)
                {
                    localizedProperties.Add(new LocalizedPropertyDescriptor(pd));
                }
            }
            return localizedProperties;
        }

        /// <summary>
        /// Returns the properties for this instance of a component using the attribute array as a filter.
        /// </summary>
        /// <param name="attributes">An array of type <see cref="T:System.Attribute"></see> that is used as a filter.</param>
        /// <returns>
        /// A <see cref="T:System.ComponentModel.PropertyDescriptorCollection"></see> that represents the filtered properties for this component instance.
        /// </returns>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // The filtered set is built for each call from its own attributes; only the unfiltered
            // set of GetProperties() is cached.
            PropertyDescriptorCollection originalProps = TypeDescriptor.GetProperties(this, attributes, true);
            PropertyDescriptorCollection filteredProperties = new PropertyDescriptorCollection(null);
            foreach (PropertyDescriptor pd in originalProps)
            {
                filteredProperties.Add(new LocalizedPropertyDescriptor(pd));
            }
            return filteredProperties;
        }

        /// <summary>
        /// Returns an object that contains the property described by the specified property descriptor.
        /// </summary>
        /// <param name="pd">A <see cref="T:System.ComponentModel.PropertyDescriptor"></see> that represents the property whose owner is to be found.</param>
        /// <returns>
        /// An <see cref="T:System.Object"></see> that represents the owner of the specified property.
        /// </returns>
        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

        #endregion
    }

}
