using System;

namespace PlusDomain
{
    /// <summary>
    /// DocumentType Data Object, used for data update.
    /// </summary>
    [Serializable]
    public class DocumentTypeDO
    {
        public int DocumentTypeID { get; set; }
        /// <summary>
        /// DocumentType1 holds the type's name; the property cannot share the class name.
        /// </summary>
        public string DocumentType1 { get; set; }
    }

    /// <summary>
    /// DocumentType Domain Object, used for data entry.
    /// </summary>
    public class DocumentType : DocumentTypeDO
    {
        public DocumentType()
        {
            // Starts empty so documents can be attached before saving.
            this.LocationDocuments = new System.Collections.Generic.List<LocationDocument>();
        }

        public virtual System.Collections.Generic.ICollection<LocationDocument> LocationDocuments { get; set; }
    }
}
