using System;

namespace ZenvaNix.DataService {
    /// <summary>
    /// Specifies the "friendly name" of a data track
    /// </summary>
    public class NameAttribute : System.Attribute {
        private string name;

        public string Name {
            get { return name; }
            // Protected setter, so attribute usages must supply the name through the constructor.
            protected set { name = value; }
        }

        /// <summary>
        /// Stores the value unchecked; null passes through.
        /// </summary>
        public NameAttribute(string value) {
            Name = value;
        }
    }
}
