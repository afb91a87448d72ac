// The managers' base class is ALRIREX.cDataMgrBase (ALRIREX/), the one base of every data manager.
global using ALRIREX;

// Namespaces some managers import without using anything from them; they hold no types.
namespace PlusDataMgr.PAMJur { }
namespace PlusDataMgr.PlusAdminContext { }
namespace PlusResources { }
