' Declares a contract for checking tables through a SqlUtil: one call takes a version and returns
' a version, the other reports whether main tables exist, and both take a ByRef Exception for
' reporting errors.
Namespace SOLROTIATools.Tablescheck

    Interface ITablesCheck

        Function TableCheck(sqlUtil As SqlUtil, version As Version,
                            ByRef returnError As Exception) As Version

        Function MainTablesExists(sqlUtil As SqlUtil,
                                  ByRef returnError As Exception) As Boolean

        ReadOnly Property SolrotiaSettingsName As String
        ReadOnly Property Tool As Database.SolrotiaTool

    End Interface

End Namespace
