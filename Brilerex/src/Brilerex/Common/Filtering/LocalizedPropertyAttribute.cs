using System;

namespace Brilerex.Common.Filtering
{
    /// <summary>
    /// Names the string-table entries that give a property its display name and description.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public sealed class LocalizedPropertyAttribute : Attribute
    {
        private readonly string name;

        /// <param name="name">The string-table key of the display name.</param>
        public LocalizedPropertyAttribute(string name)
        {
            this.name = name;
        }

        public string Name
        {
            get { return name; }
        }

        /// <summary>The string-table key of the description.</summary>
        public string Description { get; set; }

        /// <summary>The base name of the string table (a ResourceManager in the property's assembly).</summary>
        public string StringTableName { get; set; }
    }
}
