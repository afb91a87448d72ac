namespace PlusDomain
{
    using System;
    using System.ComponentModel.DataAnnotations;
    
    
    /// <summary>
    /// Contains the raw data for serializing a client comment object.
    /// </summary>
    [Serializable]
    public class ClientCommentDO
    {
        /// <summary>
        /// ClientCommentID. Also, primary key in DB
        /// </summary>
        public int ClientCommentID
        {
            // Primary key for the comment record.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ClientID property.  
        /// </summary>  
        public long ClientID
        {
            // Key of the owning client. Its type is long, unlike the int keys used for the comment
            // itself and for AddBy and ModBy.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the Comments property.  
        /// </summary>  
        public string Comments
        {
            // Comment text. No length or required rule is declared on this class.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AddBy property.  
        /// </summary>  
        public int AddBy
        {
            // Audit field recording the creator. It is an int user id, matching AddBy on
            // WebUserDO.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the AddDT property.  
        /// </summary>  
        public DateTime AddDT
        {
            // Audit timestamp. Being a non-nullable DateTime, it defaults to DateTime.MinValue if
            // it is never set.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ModBy property.  
        /// </summary>  
        public int ModBy
        {
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ModDT property.  
        /// </summary>  
        public DateTime ModDT
        {
            // Same default as AddDT if it is never set.
            get;
            set;
        }

        /// <summary>  
        /// Gets or sets the ClientCommentTypeID property.  
        /// </summary>  
        public int? ClientCommentTypeID
        {
            // Nullable, so a comment may exist without any type assigned.
            get;
            set;
        }
    }

    /// <summary>
    /// The object instance version of the Client Comment class. Used
    /// to share common code between the client and server and ensure
    /// separation of concerns between client, server, and DB.
    /// </summary>
    public class ClientComment : ClientCommentDO
    {
        /// <summary>
        /// The associated client
        /// </summary>
        public virtual Client Client { get; set; }
    }
}
