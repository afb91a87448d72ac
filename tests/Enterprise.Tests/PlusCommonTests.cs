/*
 * Tests the shared helpers: cNull's mapping between database nulls and defaults,
 * cValidationError's list joining, cObject's JSON round trip and cObjectInjection's property
 * copying. The cCrypt test also needs a key from configuration, so it runs in a separate AppDomain
 * built with its own config file. All other tests run in memory.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.IO;
using PlusBusiCommon;
using PlusCommon;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusCommonTests
    {
        [Fact]
        public void cNull_NullKindsGiveTheDefault_ValuesComeThrough()
        {
            // Readers hand over null, DBNull or a null SqlTypes value; all count as no value.
            Assert.Equal(-1, cNull.ToSysInt32(null, -1));
            Assert.Equal(-1, cNull.ToSysInt32(DBNull.Value, -1));
            Assert.Equal(-1, cNull.ToSysInt32(SqlInt32.Null, -1));
            Assert.Equal(7, cNull.ToSysInt32(new SqlInt32(7), -1));
            // ToSysString turns a DBNull into "", but ToNString keeps a null SqlString as null.
            Assert.Equal("", cNull.ToSysString(DBNull.Value));
            Assert.Null(cNull.ToNString(SqlString.Null));
            Assert.Equal("text", cNull.ToSysString(new SqlString("text")));
            // The other way, a null becomes DBNull.Value for use as a parameter.
            Assert.Equal(DBNull.Value, cNull.ToDB(null));
        }

        [Fact]
        public void cNull_UnsetDatesAndIdsAreNull()
        {
            // VB's Nothing date and the smalldatetime minimum mean "no date"; -1 is a new appointment's id.
            Assert.True(cNull.IsNullVal(DateTime.MinValue));
            Assert.True(cNull.IsNullVal(SQLHelper.SqlSmallDateTimeMin));
            Assert.False(cNull.IsNullVal(new DateTime(2020, 5, 1)));
            // -1 counts as a null id, but other negatives such as -3 do not.
            Assert.True(cNull.IsNullVal(-1));
            Assert.False(cNull.IsNullVal(-3));
            // A DBNull date converts to the smalldatetime minimum, which IsNullVal treats as no
            // date.
            Assert.Equal(SQLHelper.SqlSmallDateTimeMin, cNull.ToSysSmallDateTime(DBNull.Value));
        }

        [Fact]
        public void JoinCollections_AddsTheErrors_ToStringCollectionJoinsTheMessages()
        {
            var oErrors = new List<cValidationError> { new cValidationError("VIN", "VIN missing") };
            cValidationError.JoinCollections(oErrors, new[] { new cValidationError("Make", "Make missing") });
            // A null second list adds nothing; messages are joined with "\n" in the order they
            // were added.
            cValidationError.JoinCollections(oErrors, null);
            Assert.Equal("VIN missing\nMake missing", cValidationError.ToStringCollection(oErrors, "\n"));
        }

        [Fact]
        public void FromSerial_ReadsWhatToJSONWrote()
        {
            // The client keeps an object as ToJSON text and later compares it with FromSerial's copy.
            var oCopy = cObject.FromSerial<cTupleLong>(cObject.ToJSON(new cTupleLong(12345678901, "Smith")));
            // The id is beyond Int32 range, so this checks that the full long survives the round
            // trip.
            Assert.Equal(12345678901, oCopy.ID);
            Assert.Equal("Smith", oCopy.Description);
        }

        [Fact]
        public void cObjectInjection_ConvertsToTheTargetsType_KeepsWhatANullCannotTake()
        {
            // A listed snapshot (int status, DateTime? date) is copied into an appointment object (byte, DateTime).
            var oTarget = new InjectTarget { BeginDT = new DateTime(2020, 1, 2) };
            Omu.ValueInjecter.StaticValueInjecter.InjectFrom<cObjectInjection>(oTarget, new InjectSource { AppointmentStatusID = 3, VehicleID = 42 });
            // int 3 narrows to byte and the long fills long?, while the null BeginDT leaves the
            // target's date unchanged.
            Assert.Equal((byte)3, oTarget.AppointmentStatusID);
            Assert.Equal(42L, oTarget.VehicleID);
            Assert.Equal(new DateTime(2020, 1, 2), oTarget.BeginDT);
        }

        public class InjectSource
        {
            public int AppointmentStatusID { get; set; }
            public long VehicleID { get; set; }
            public DateTime? BeginDT { get; set; }
        }

        public class InjectTarget
        {
            public byte AppointmentStatusID { get; set; }
            public long? VehicleID { get; set; }
            public DateTime BeginDT { get; set; }
        }

        [Fact]
        public void cCrypt_DecryptGivesBackWhatEncryptHid()
        {
            // The key comes from the app setting CryptKey, so this runs in a domain with such a config file.
            string sConfig = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".config");
            File.WriteAllText(sConfig, "<configuration><appSettings><add key=\"CryptKey\" value=\"test phrase\" /></appSettings></configuration>");
            // The config file has to be set when the domain is created, because
            // ConfigurationManager reads the file of the domain it runs in.
            var oSetup = new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, ConfigurationFile = sConfig };
            AppDomain oDomain = AppDomain.CreateDomain("crypt", null, oSetup);
            try
            {
                // The runner is created inside the new domain and reached through a proxy, so
                // cCrypt runs under the CryptKey setting.
                var oRunner = (CryptRunner)oDomain.CreateInstanceAndUnwrap(typeof(CryptRunner).Assembly.FullName, typeof(CryptRunner).FullName);
                string sHidden = oRunner.Encrypt("{\"Serial\":\"A123\"}");
                Assert.NotEqual("{\"Serial\":\"A123\"}", sHidden);
                Assert.Equal("{\"Serial\":\"A123\"}", oRunner.Decrypt(sHidden));
            }
            finally
            {
                // Runs even when an assertion fails: the domain is unloaded first, then its config
                // file deleted.
                AppDomain.Unload(oDomain);
                File.Delete(sConfig);
            }
        }

        /// <summary>
        /// Deriving from MarshalByRefObject keeps calls from the test's domain running in the
        /// domain that holds the config.
        /// </summary>
        public class CryptRunner : MarshalByRefObject
        {
            public string Encrypt(string s) { return cCrypt.Encrypt(s); }
            public string Decrypt(string s) { return cCrypt.Decrypt(s); }
        }
    }
}
