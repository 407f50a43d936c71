''' <summary>
''' A collection of screening rules in the order they were added.
''' </summary>
<ComClass(COS_CriteriaRuleCollClassId, COS_CriteriaRuleCollInterfaceId, COS_CriteriaRuleCollEventID)>
Public Class CCriteriaRuleCollection
    Inherits List(Of CCriteriaRule)

    ''' <summary>
    ''' Adds a technical rule whose rule text is the formula and returns it.
    ''' </summary>
    Public Function AddRule_TechnicalFormula(ByVal sFormula As String) As CCriteriaRule
        Dim oCriteriaRule As New CCriteriaRule(sFormula)
        oCriteriaRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula
        Add(oCriteriaRule)
        Return oCriteriaRule
    End Function

End Class
