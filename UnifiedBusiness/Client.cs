/*
 * Creates a UnifiedContext for the "UnifiedContext" connection name when constructed and keeps it
 * in a private field for the instance.
 */
using System.Data.SqlClient;
using System;
using UnifiedDomain;
using PlusDomain;

using Scheduler = UnifiedDomain.Scheduler;
using Version = UnifiedDomain.Version;
using Microsoft.EntityFrameworkCore;

namespace UnifiedBusiness
{
    internal class Client
    {
        private UnifiedContext _Context;
        public Client()
        {
            _Context = new UnifiedContext("UnifiedContext"); ;
        }  
    }
}
