/*
 * Declares the block preamble property and a PropertyInfo array field for PamV3ControllerStatus.
 */
namespace L250_DLL
{
    public partial class Protocol
    {

        public partial class PamV3ControllerStatus
        {
            public BlockPreamble preamble { get; set; }
            private System.Reflection.PropertyInfo[] _PropertyInfos = null;

        }

    }
}
