' Describes one tab holding a list of ISGroup entries, each with its own string array of buttons,
' giving a tab, group and button hierarchy. Groups is read-only and marked InnerProperty, so the
' page parser fills it from elements nested inside the tab's markup. The designer persists the
' list's contents rather than the list object.
Imports System.ComponentModel
Imports System.Web.UI

<ParseChildren(True)>
Public Class ISTab
   Private _id As String = ""
   <Category("Misc"), NotifyParentProperty(True)>
   Public Property Id() As String
      Get
         Return _id
      End Get
      Set(ByVal Value As String)
         _id = Value
      End Set
   End Property


   Private _text As String = ""
   <NotifyParentProperty(True), Category("Misc")>
   Public Property Text() As String
      Get
         Return _text
      End Get
      Set(ByVal Value As String)
         _text = Value
      End Set
   End Property

   ''' <summary>
   ''' Created with the tab, so Groups is never Nothing; both constructors leave it empty for
   ''' callers to add to.
   ''' </summary>
   Private _groups As New List(Of ISGroup)
   <Category("Behavior"), NotifyParentProperty(True)> _
   <PersistenceMode(PersistenceMode.InnerProperty), Browsable(False), _
   DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
   Public ReadOnly Property Groups() As List(Of ISGroup)
      Get
         Return _groups
      End Get
   End Property
   ''' <summary>
   ''' With no Text, the base method gives the type's full name, "BravoFen.ISTab".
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
   Public Sub New(ByVal tabId As String, ByVal tabText As String)
      Id = tabId
      Text = tabText
   End Sub
End Class
