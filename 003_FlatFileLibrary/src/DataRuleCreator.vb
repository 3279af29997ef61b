' Builds a data rule object from one XML definition element, choosing the rule class by the
' element's local name through GeneralChecker.GetCheckType. After the rule is made, an optional
' Where child becomes a condition collection owned by the rule, and an optional Action child
' becomes its row action. The four-argument overload does the same work and then sets the rule's
' InWhere flag on the result.
Imports System.Xml.XPath

Public Class DataRuleCreator

    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn, ByVal inWhere As Boolean) As IDataRule
        ' The inner overload repeats this check; this one only gives a different message.
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for FlatFile Create function.", "definition")
        Dim r As IDataRule = Create(definition, parent, column)
        r.InWhere = inWhere
        Return r
    End Function

    Public Shared Function Create(ByVal definition As IXPathNavigable, ByVal parent As IDataRule, ByVal column As DataSources.DataColumn) As IDataRule
        If definition Is Nothing Then Throw New ArgumentException("Definition is not provided for GeneralChecker Create function.", "definition")

        Dim navigator As XPathNavigator = definition.CreateNavigator
        Dim check As IDataRule
        ' GetCheckType receives only the local name, without any prefix.
        Dim ruleType As DataRuleType = GeneralChecker.GetCheckType(navigator.LocalName)

        Select Case ruleType
            Case DataRuleType.Required
                check = New RequiredChecker(parent, column)
            Case DataRuleType.Empty
                check = New EmptyChecker(parent, column)
            ' Value and Length rules share one class, and both pass it the definition.
            Case DataRuleType.Value, DataRuleType.Length
                check = New ValueCompareChecker(definition, parent, column)
            Case DataRuleType.Compare
                check = New FieldsCompareChecker(definition, parent, column)
            Case DataRuleType.AndContainer, DataRuleType.OrContainer, DataRuleType.NotContainer
                ' Container rules take InWhere from the parent, so a nested And, Or or Not inside
                ' a Where block stays marked as part of it. With no parent, InWhere is False.
                Dim inWhere As Boolean
                If Not parent Is Nothing Then inWhere = parent.InWhere
                check = ChecksCollection.CreateRuleCollection(definition, parent, column, inWhere)
            Case DataRuleType.Unique
                check = UniqueChecker.CreateUniqueRule(definition, parent, column)
            Case DataRuleType.Query
                check = QueryChecker.CreateQueryCheck(definition, parent, column)
            Case DataRuleType.Expression
                check = New VBExpressionChecker(definition, parent, column)
            Case DataRuleType.GoogleGeo
                check = New GoogleMapsGeoChecker(definition, parent, column)
            ' Any other rule type, for example Dummy, fails with NotImplementedException.
            Case Else
                Throw New NotImplementedException()
        End Select

        ' Fresh navigators are made for the Where and Action lookups because MoveToChild moves the
        ' navigator it is called on.
        Dim wnav As XPathNavigator = definition.CreateNavigator
        If wnav.MoveToChild("Where", "") Then
            ' The Where collection gets the new rule as its parent, along with the rule's column.
            ' It is flagged InWhere True, so the rules inside it run as conditions.
            check.Where = ChecksCollection.CreateRuleCollection(wnav, check, check.Column, True)
        End If

        Dim cd As XPathNavigator = definition.CreateNavigator
        If cd.MoveToChild("Action", "") Then
            check.Action = RowActionCreator.Create(cd, check)
        End If

        Return check
    End Function
End Class
