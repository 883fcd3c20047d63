Partial Module Zallevex_Library_Variables_and_Routines
    ''' <summary>
    ''' Gives the library the connection string its SQL list loads use (FrmSelect, ListX2,
    ''' CheckedListX2 through GetCnString). DBcnstr keeps three characters past the string, which
    ''' GetCnString drops, so GetCnString returns exactly the string given here.
    ''' </summary>
    Public Sub SetCnString(ByVal ConnectionString As String)
        DBcnstr = ConnectionString & "   "
    End Sub
End Module
