// The data managers' base class is ALRIREX.cDataMgrBase (017_ALRIREX), as in PlusDataMgr.
global using ALRIREX;
