' Stand-in for AFMUIL.Dll, a library that came with the program and can't be had here. The
' program's start checks that a file of this name stands beside its exe; the files that import
' its namespaces (AFMUIL.prjCommon, AFMUIL.modFTPFunctions, AFMUIL.clsImportProfile,
' AFMUIL.clsExportProfile) call nothing from them. So the library holds nothing.
