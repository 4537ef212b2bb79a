' Holds the Name, Action and Text of one entry in a CustomButton's drop-down list, set either
' through markup attributes or the three-argument constructor.
Imports System.ComponentModel
Imports System.Web.UI
<DefaultProperty("Name"), ParseChildren(True)> _
Public Class CustomDropDownItem

#Region " Properties & Events "

   Private _name As String
   <DefaultValue("")> _
   Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
   End Property

   Private _action As String
   <DefaultValue("")> _
   Public Property Action() As String
      Get
         Return _action
      End Get
      Set(ByVal value As String)
         _action = value
      End Set
   End Property

   Private _text As String
   <DefaultValue("")> _
   Public Property Text() As String
      Get
         Return _text
      End Get
      Set(ByVal value As String)
         _text = value
      End Set
   End Property
#End Region

   Public Overrides Function ToString() As String
      ' Name starts as Nothing, which Visual Basic's = treats as equal to "", so an item with no
      ' name reports "CustomDropDownItem" to lists and the designer.
      If Name = ("") Then
         Return ("CustomDropDownItem")
      Else
         Return Name
      End If
   End Function

   Public Sub New()
   End Sub

   Public Sub New ( pName As String,  pAction As String,  pText As String)
      Me.Name = pName
      Me.Action = pAction
      Me.Text = pText
   End Sub
End Class
