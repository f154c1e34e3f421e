using System;
using System.ComponentModel;
using Brilerex.Common.Filtering;

namespace Brilerex.Utilities.DataExport
{
    /// <summary>
    /// Defines the base class of all data exporter property descriptors.
    /// </summary>
    public abstract partial class BaseDataExportDescriptor : ICustomTypeDescriptor
    {
        #region ICustomTypeDescriptor Members

        /// <summary>
        /// The wrapped properties are cached per instance and built on first use.
        /// </summary>
        private PropertyDescriptorCollection localizedProperties;

        /// <summary>
        /// Returns a collection of custom attributes for this instance of a component.
        /// </summary>
        /// <returns>
        /// An <see cref="T:System.ComponentModel.AttributeCollection"></see> containing the attributes for this object.
        /// </returns>
        public AttributeCollection GetAttributes()
        {
            // Passing true skips the custom type descriptor, which avoids recursing back into this
            // class.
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
            // The collection is built once, so properties added at run time after the first call
            // are not shown.
            if (localizedProperties == null)
            {
                // The unfiltered base properties are taken with the custom descriptor skipped and
                // wrapped one by one for localization.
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
            // set of the other overload is cached.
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
            // Every property belongs to this object itself, so the grid edits this instance
            // directly.
            return this;
        }

        #endregion
    }
}
