Namespace ObjektSuche
  Public Class clsOperator
    Public Negation As Boolean = False
    Public [Operator] As LogOperatop = LogOperatop.loNoOperator
    ''' <summary>
    ''' Builds a connector from a leading space, then "and " or "or ", then "not " if Negation is
    ''' set; loAnd with Negation gives " and not ".
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim aString As String = " "

      Select Case Me.Operator
        Case LogOperatop.loAnd
          aString += "and "
        Case LogOperatop.loOr
          aString += "or "
      End Select

      If Negation Then aString += "not "

      Return aString
    End Function
  End Class
End Namespace
