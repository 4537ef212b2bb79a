' Describes one toolbar button as plain settable properties that markup or the designer fills in,
' with an optional list of CustomDropDownItem entries. ParseChildren(True) makes the page parser
' treat nested elements as property values rather than child controls, so DropDownItems is filled
' from inner markup.
Imports System.ComponentModel
Imports System.Web.UI
<ParseChildren(True), 
DefaultProperty("Name")>
Public Class CustomButton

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

    Private _toolTips As String
    <DefaultValue("")> _
    Public Property ToolTips() As String
        Get
            Return _toolTips
        End Get
        Set(ByVal value As String)
            _toolTips = value
        End Set
    End Property


   Private _icon As String
   <DefaultValue("")> _
   Public Property Icon() As String
        Get
            Return _icon
        End Get
        Set(ByVal value As String)
            _icon = value
        End Set
    End Property

    ''' <summary>
    ''' IconWidth is stored as an Integer but exposed as a String, so each assignment converts
    ''' implicitly: setting "12" stores 12 and reads back "12", a fresh button reads "0", and text
    ''' that is not a number throws an InvalidCastException.
    ''' </summary>
    Private _iconWidth As Integer
   <DefaultValue("")> _
   Public Property IconWidth() As String
        Get
            Return _iconWidth
        End Get
        Set(ByVal value As String)
            _iconWidth = value
        End Set
    End Property


    ''' <summary>
    ''' The list is created with the button and the property is read-only, so parsed items are added
    ''' to this one list instead of replacing it.
    ''' </summary>
    Private _ddItems As New List(Of CustomDropDownItem)
    <Category("Behavior")> _
    <PersistenceMode(PersistenceMode.InnerProperty), _
    Browsable(False), _
    DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), _
    NotifyParentProperty(True)> _
    Public ReadOnly Property DropDownItems() As List(Of CustomDropDownItem)
        Get
            Return _ddItems
        End Get
    End Property


#End Region

   Public Overrides Function ToString() As String
      ' A Nothing Name also compares equal to "" in Visual Basic, so an unnamed button shows as
      ' "CustomButton".
      If Name = "" Then
         Return "CustomButton"
      Else
         Return Name
      End If
   End Function

   Public Sub New()
   End Sub

   Public Sub New ( pName As String,  pAction As String, pTooltips As String,  pIcon As String)
      Me.Name = pName
      Me.Action = pAction
      Me.ToolTips = pTooltips
      Me.Icon = pIcon
      Me.IconWidth = 0
   End Sub


End Class
