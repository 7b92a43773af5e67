Namespace Commons

    ''' <summary>
    ''' SeldaRio.Commons holds the helpers shared by the SeldaRio programs. S7 Backup imports the
    ''' namespace but calls none of its members, so it holds only this description.
    ''' </summary>
    Public NotInheritable Class NamespaceDoc
        Private Sub New()
        End Sub
    End Class

End Namespace
