Namespace Rules
''' <summary>
''' Base of the panels that edit the settings particular to one rule type. EditRuleForm puts one
''' of these in its settings panel and calls LoadRule, ValidateRule and SaveRule on it; the base
''' versions do nothing, for rule types with no settings of their own.
''' </summary>
Public Class SettingsControlBase
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the rule's settings into the panel's controls.
    ''' </summary>
    Public Overridable Sub LoadRule(ByRef R As SydaRa.DB.DBInspector.Rules.BaseRule)
    End Sub

    ''' <summary>
    ''' Copies the panel's controls into the rule.
    ''' </summary>
    Public Overridable Function SaveRule(ByRef R As SydaRa.DB.DBInspector.Rules.BaseRule) As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns a message describing what is wrong with the settings, or an empty string when
    ''' they may be saved.
    ''' </summary>
    Public Overridable Function ValidateRule() As String
        Return ""
    End Function

End Class
End Namespace
