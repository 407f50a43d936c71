Partial Public Class CCriteriaRule

    ''' <summary>
    ''' A blank, unnamed rule with the given rule text.
    ''' </summary>
    Public Sub New(ByVal sRuleText As String)
        msRuleText = sRuleText
        msName = ""
        msSQLText = ""
        msSymbol = ""
        msDescription = ""
        msFieldShortName = ""
        msFieldDisplayName = ""
        mbIsEditable = True
        mbIsViewable = True
        mbIsDeletable = True
    End Sub

End Class
