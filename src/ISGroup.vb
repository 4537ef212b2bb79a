' Describes a group inside an ISTab, holding its buttons as a string array rather than as objects.
' The array is written to markup as a single attribute through StringArrayConverter, and the
' designer edits it with ButtonsListEditor. Id and Text start as empty strings rather than
' Nothing, so ToString's empty check works on a new group.
Imports System.ComponentModel
Imports System.Web.UI
Imports BravoFen.Design
Imports System.Drawing.Design
<ParseChildren(True)> _
Public Class ISGroup
   Private _id As String = ""
   <Category("Misc")> <NotifyParentProperty(True)> _
   Public Property Id() As String
      Get
         Return _id
      End Get
      Set(ByVal Value As String)
         _id = Value
      End Set
   End Property

   Private _text As String = ""
   <Category("Misc")> <NotifyParentProperty(True)> _
   Public Property Text() As String
      Get
         Return _text
      End Get
      Set(ByVal Value As String)
         _text = Value
      End Set
   End Property

   ''' <summary>
   ''' Starts as an empty array so a fresh group can be looped over without a null check; the
   ''' three-argument constructor and the setter can still store Nothing. In markup the value is
   ''' comma-separated, so Buttons="a,b" parses to a two-element array.
   ''' </summary>
   Private _buttons As String() = {}
   <Editor(GetType(ButtonsListEditor), GetType(UITypeEditor)), NotifyParentProperty(True)> _
   <PersistenceMode(PersistenceMode.Attribute), Category("Behavior")> _
   <TypeConverter(GetType(System.Web.UI.WebControls.StringArrayConverter))> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
   Public Property Buttons() As String()
      Get
         Return _buttons
      End Get
      Set(ByVal Value As String())
         _buttons = Value
      End Set
   End Property
   ''' <summary>
   ''' With no Text, the base method gives the type's full name, "BravoFen.ISGroup".
   ''' </summary>
   Public Overrides Function ToString() As String
      If Text = ("") Then
         Return MyBase.ToString()
      Else
         Return Text
      End If
   End Function

   Public Sub New()
   End Sub
   Public Sub New(ByVal grpId As String, ByVal grpText As String)
      Id = grpId
      Text = grpText
   End Sub
   Public Sub New(ByVal grpId As String, ByVal grpText As String, ByVal btns As String())
      Id = grpId
      Text = grpText
      Buttons = btns
   End Sub
End Class
