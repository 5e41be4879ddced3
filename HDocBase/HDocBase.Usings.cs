// HDOCBASELib.cs names DBTreeRun without importing DalriLio, where it lives.
global using DBTreeRun = DalriLio.DBTreeRun;
