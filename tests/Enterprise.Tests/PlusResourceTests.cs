/*
 * Tests text lookup in cResource: an id with no text falls back to its enum name, and a language's
 * text is read from that language's resources.
 */
using System.IO;
using System.Reflection;
using System.Resources;
using PlusCommon;
using PlusResource;
using Xunit;

namespace Enterprise.Tests
{
    public class PlusResourceTests
    {
        [Fact]
        public void GetTextC_IdWithoutText_GivesTheIdsName()
        {
            // The code passes some ids as bare numbers (GetTextC(3698)); they reach the named id.
            Assert.Equal("L3698", new cResource(LanguageID.English, "USA").GetTextC((ResTextClient)3698));
        }

        [Fact]
        public void GetTextW_TextInTheLanguagesResources_IsGiven()
        {
            string sDir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            using (var oWriter = new ResourceWriter(Path.Combine(sDir, "lang_fr.resources")))
                oWriter.AddResource("SecurePayment", "fr text");
            // The class's private static resourceMan is replaced by a manager over the written
            // file, so the lookup reads its one entry. The finally clears it so that other tests
            // don't keep this manager.
            FieldInfo oField = typeof(lang_fr).GetField("resourceMan", BindingFlags.NonPublic | BindingFlags.Static);
            oField.SetValue(null, ResourceManager.CreateFileBasedResourceManager("lang_fr", sDir, null));
            try
            {
                Assert.Equal("fr text", new cResource(LanguageID.French, "USA").GetTextW(ResTextWeb.SecurePayment));
            }
            finally
            {
                oField.SetValue(null, null);
            }
        }
    }
}
