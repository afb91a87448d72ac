/*
 * A client identifier paired with named option values kept in key order; the constructor starts
 * the options empty rather than null.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace UnifiedLocalRepositoryWebService
{
    public class ClientLR
    {
        public ClientLR()
        {
            ClientOptionSet = new SortedDictionary<string, Object>();
        }
        
        public Int64 ClientId { get; set; }
        public SortedDictionary<string, Object> ClientOptionSet { get; set; }
    }
}
