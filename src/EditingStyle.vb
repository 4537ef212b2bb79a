' Describes one CSS rule offered to the editor: its rule text, whether it appears in a selector, a
' caption and the CSS declarations. Rule and ShowInSelector start at the values their DefaultValue
' attributes name, so a designer leaves them out of markup until they are changed.
' NotifyParentProperty on every property marks the containing property as changed when one of them
' is edited.
Imports System.ComponentModel
Imports System.Web.UI
<ParseChildren(True), DefaultProperty("Rule")> _
Public Class EditingStyle

#Region " Properties & Events "

   Private _rule As String = "CssRule"
   <NotifyParentProperty(True), DefaultValue("CssRule")> _
          Public Property Rule() As String
        Get
            Return _rule
        End Get
        Set(ByVal value As String)
            _rule = value
        End Set
    End Property

   Private _showInSelector As Boolean = True
   <NotifyParentProperty(True), DefaultValue(True)> _
           Public Property ShowInSelector() As Boolean
        Get
            Return _showInSelector
        End Get
        Set(ByVal value As Boolean)
            _showInSelector = value
        End Set
    End Property

   Private _caption As String
   <NotifyParentProperty(True), DefaultValue("")> _
          Public Property Caption() As String
        Get
            Return _caption
        End Get
        Set(ByVal value As String)
            _caption = value
        End Set
    End Property

    Private _cssText As String
    <NotifyParentProperty(True), DefaultValue("")> _
    Public Property CssText() As String
        Get
            Return _cssText
        End Get
        Set(ByVal value As String)
            _cssText = value
        End Set
    End Property

#End Region

   Public Overrides Function ToString() As String
      ' An empty or Nothing Rule falls back to the same "CssRule" text used as the field's
      ' default, so the item never shows a blank label.
      If Rule = "" Then
         Return "CssRule"
      Else
         Return Rule
      End If
   End Function

   Public Sub New()
   End Sub

   Public Sub New(ByVal pRule As String, ByVal pShowInSelector As Boolean, ByVal pCaption As String, ByVal pCssText As String)
      Me.Rule = pRule
      Me.ShowInSelector = pShowInSelector
      Me.Caption = pCaption
      Me.CssText = pCssText
   End Sub

End Class
