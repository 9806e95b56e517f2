' Edit panel for a text-replacement rule: LoadRule copies the rule's from and to text into two
' boxes, ValidateRule names any empty box, and SaveRule writes both boxes back.
Namespace Rules.ReplaceText
Public Class SettingsControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Function SaveRule(ByRef R As SydaRa.DB.DBInspector.Rules.BaseRule) As String
        ' R is cast to ReplaceText, so passing any other rule type throws InvalidCastException.
        CType(R, SydaRa.DB.DBInspector.Rules.ReplaceText).FromText = Me.TxtFromText.Text
        CType(R, SydaRa.DB.DBInspector.Rules.ReplaceText).ToText = Me.TxtToText.Text
    End Function

    Public Overrides Sub LoadRule(ByRef R As SydaRa.DB.DBInspector.Rules.BaseRule)
        Me.TxtFromText.Text = CType(R, SydaRa.DB.DBInspector.Rules.ReplaceText).FromText
        Me.TxtToText.Text = CType(R, SydaRa.DB.DBInspector.Rules.ReplaceText).ToText
    End Sub

    Public Overrides Function ValidateRule() As String
        ' Both empty gives the combined message, otherwise the first empty box is named; with both
        ' filled no Return runs, so the result is Nothing.
        If Me.TxtFromText.Text = "" And Me.TxtToText.Text = "" Then
            Return "Please specify the text you wish to replace, and what you wish to replace it with"
        ElseIf Me.TxtFromText.Text = "" Then
            Return "Please specify the text you wish to replace"
        ElseIf Me.TxtToText.Text = "" Then
            Return "Please specify the replacement text"
        End If

    End Function
End Class
End Namespace
