/*
 * Wraps another property descriptor, fixing its display name and description once in the
 * constructor and forwarding every type query and value operation to the wrapped descriptor. Text
 * is looked up only when the property carries LocalizedPropertyAttribute with a StringTableName,
 * using a ResourceManager for that base name in the component type's assembly. Any key the table
 * lacks keeps the wrapped descriptor's own text.
 */
using System;
using System.ComponentModel;
using System.Resources;

namespace Brilerex.Common.Filtering
{
    /// <summary>
    /// Wraps a property descriptor; a property marked with <see cref="LocalizedPropertyAttribute"/> takes its display
    /// name and description from the string table the attribute names, any other keeps its own.
    /// </summary>
    public class LocalizedPropertyDescriptor : PropertyDescriptor
    {
        private readonly PropertyDescriptor basePropertyDescriptor;
        private readonly string displayName;
        private readonly string description;

        /// <summary>
        /// The base constructor copies the wrapped descriptor's name and attributes, so the
        /// attribute lookup below sees the same attributes.
        /// </summary>
        public LocalizedPropertyDescriptor(PropertyDescriptor basePropertyDescriptor)
            : base(basePropertyDescriptor)
        {
            this.basePropertyDescriptor = basePropertyDescriptor;
            displayName = basePropertyDescriptor.DisplayName;
            description = basePropertyDescriptor.Description;
            LocalizedPropertyAttribute localized =
                basePropertyDescriptor.Attributes[typeof(LocalizedPropertyAttribute)] as LocalizedPropertyAttribute;
            if (localized != null && !string.IsNullOrEmpty(localized.StringTableName))
            {
                // A ResourceManager is built for each descriptor. GetString throws
                // MissingManifestResourceException when no resources with this base name can be
                // found.
                ResourceManager strings = new ResourceManager(localized.StringTableName, basePropertyDescriptor.ComponentType.Assembly);
                // GetString uses the current UI culture and returns null for an absent key. For
                // example, a missing key keeps the original DisplayName instead of showing null.
                displayName = strings.GetString(localized.Name) ?? displayName;
                // Without a Description key the wrapped descriptor's description is kept even when
                // the name was localized.
                if (!string.IsNullOrEmpty(localized.Description))
                {
                    description = strings.GetString(localized.Description) ?? description;
                }
            }
        }

        public override string DisplayName
        {
            get { return displayName; }
        }

        public override string Description
        {
            get { return description; }
        }

        public override Type ComponentType
        {
            get { return basePropertyDescriptor.ComponentType; }
        }

        public override bool IsReadOnly
        {
            get { return basePropertyDescriptor.IsReadOnly; }
        }

        public override Type PropertyType
        {
            get { return basePropertyDescriptor.PropertyType; }
        }

        public override bool CanResetValue(object component)
        {
            return basePropertyDescriptor.CanResetValue(component);
        }

        /// <summary>
        /// Reads, writes and resets all go through the wrapped descriptor, so only the displayed
        /// text differs from the original property.
        /// </summary>
        public override object GetValue(object component)
        {
            return basePropertyDescriptor.GetValue(component);
        }

        public override void ResetValue(object component)
        {
            basePropertyDescriptor.ResetValue(component);
        }

        public override void SetValue(object component, object value)
        {
            basePropertyDescriptor.SetValue(component, value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return basePropertyDescriptor.ShouldSerializeValue(component);
        }
    }
}
