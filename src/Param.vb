' Stores a name and value pair, with ToString giving the name for display.
Imports System.ComponentModel
Imports System.Web.UI
<ParseChildren(True), DefaultProperty("Name")> _
Public Class Param

#Region " Properties & Events "

   Private _name As String
    <DefaultValue("Param")> _
   Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

   Private _value As String
   <DefaultValue("")> _
   Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property

#End Region

   Public Overrides Function ToString() As String
      ' Name starts as Nothing, which compares equal to "" here, so an unnamed Param displays as
      ' "Param", the same text its DefaultValue attribute gives.
      If Name = "" Then
         Return "Param"
      Else
         Return Name
      End If
   End Function

   Public Sub New()
   End Sub

   Public Sub New(ByVal pName As String, ByVal pValue As String)
      Me.Name = pName
      Me.Value = pValue
   End Sub

End Class
