using System;
using System.Xml;
using System.Xml.XPath;

namespace Brilerex.Utilities.DataExport
{
	/// <summary>
	/// Represents a single field in a <see cref="DataSet"/>.
	/// </summary>
	public class DataSetField
	{
		private string name = string.Empty;
		private string dataField = string.Empty;
		private TypeCode fieldTypeCode = TypeCode.Object;
		private string displayGroup = string.Empty;

		/// <summary>
		/// Deserializes the specified <see cref="IXPathNavigable"/> element to a new <see cref="DataSetField"/> instance.
		/// </summary>
		/// <param name="fieldElement">The <see cref="IXPathNavigable"/> field element to deserialize.</param>
		/// <returns>A new <see cref="DataSetField"/> instance.</returns>
		public static DataSetField Create(IXPathNavigable fieldElement)
		{
			if (fieldElement == null)
			{
				throw new ArgumentNullException("fieldElement");
			}

			DataSetField field = null;
			XPathNavigator navigator = fieldElement.CreateNavigator();
			// Any element not named "Field" yields null instead of an exception, so callers must
			// check the result.
			if (navigator.Name == "Field")
			{
				field = new DataSetField();
				// GetAttribute returns an empty string when Name is absent, so a loaded field can
				// have an empty name, which the public constructor would reject.
				field.name = navigator.GetAttribute("Name", string.Empty);

				// Only direct children are scanned; unknown child elements are ignored and a
				// missing one keeps its field initializer default.
				if (navigator.MoveToFirstChild())
				{
					do
					{
						switch (navigator.Name)
						{
							case "DataField":
								field.dataField = navigator.Value;
								break;
							case "TypeName":
								// Enum.Parse is case-sensitive here and throws on an empty or
								// unknown name, so a bad TypeName fails the whole load rather than
								// leaving the Object default.
								field.fieldTypeCode = (TypeCode) Enum.Parse(typeof(TypeCode), navigator.Value);
								break;
							case "DisplayGroup":
								field.displayGroup = navigator.Value;
								break;
						}

					} while (navigator.MoveToNext());
				}
			}

			return field;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="DataSetField"/> class.
		/// </summary>
		/// <param name="name">The field name.</param>
		/// <param name="dataField">The column in a <see cref="DataTable"/> holding the field data.</param>
		/// <param name="fieldTypeCode">The <see cref="TypeCode"/> used to serialize data.</param>
		/// <param name="displayGroup">The group this field should be displayed under in UI.</param>
		public DataSetField(string name, string dataField, TypeCode fieldTypeCode, string displayGroup)
		{
			if (string.IsNullOrEmpty(name))
			{
				throw new ArgumentNullException("name");
			}

			if (string.IsNullOrEmpty(dataField))
			{
				throw new ArgumentNullException("dataField");
			}

			this.name = name;
			this.dataField = dataField;
			this.fieldTypeCode = fieldTypeCode;
			this.displayGroup = displayGroup;
		}

		/// <summary>
		/// Used only by Create, which must bypass the public constructor's non-empty checks on name
		/// and dataField.
		/// </summary>
		private DataSetField() {}

		/// <summary>
		/// Gets or sets the field name.
		/// </summary>
		/// <value>The field name.</value>
		public string Name
		{
			get { return this.name; }
			set { this.name = value; }
		}

		/// <summary>
		/// Gets or sets the the column in a <see cref="DataTable"/> holding the field data.
		/// </summary>
		public string DataField
		{
			get { return this.dataField; }
			set { this.dataField = value; }
		}

		/// <summary>
		/// Gets or sets the <see cref="TypeCode"/> used to serialize data.
		/// </summary>
		public TypeCode FieldTypeCode
		{
			get { return this.fieldTypeCode; }
			set { this.fieldTypeCode = value; }
		}

		/// <summary>
		/// Gets or sets the group this field should be displayed under in UI.
		/// </summary>
		public string DisplayGroup
		{
			get { return this.displayGroup; }
			set { this.displayGroup = value; }
		}

		/// <summary>
		/// Writes this instance to the specified <see cref="XmlWriter"/>.
		/// </summary>
		/// <param name="writer">The writer.</param>
		public void AddToXml(XmlWriter writer)
		{
			// A null writer is silently ignored rather than rejected.
			if (writer != null)
			{
				writer.WriteStartElement("Field");
				writer.WriteAttributeString("Name", this.Name);
				writer.WriteElementString("DataField", this.DataField);
				// Writes the enum member name, e.g. "Int32", which is the form Create parses back.
				writer.WriteElementString("TypeName", this.FieldTypeCode.ToString());
				writer.WriteElementString("DisplayGroup", this.DisplayGroup);
                writer.WriteEndElement();
			}
		}
	}
}
