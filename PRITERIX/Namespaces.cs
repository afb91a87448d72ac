// The data managers' base class is ALRIREX.cDataMgrBase (ALRIREX/), as in PlusDataMgr.
global using ALRIREX;
