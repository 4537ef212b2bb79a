' Edits a string array of toolbar button names through a modal dialog in the property grid.
' GetEditStyle offers the modal style only when there is an instance to edit. EditValue then
' gathers the names of the instance's custom buttons and passes them, with the current value, to
' FrmButtonList. It returns the dialog's selection only on OK and otherwise returns the original
' value.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design

Namespace Design
Class ButtonsListEditor
    Inherits UITypeEditor

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object


        If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If Not (editorService Is Nothing) Then
                 
                ' The instance is the editor in its own grid, or an ISGroup in the tab builder's grid,
                ' which offers no custom buttons.
                Dim editor As WYSIWYGEditor = TryCast(context.Instance, WYSIWYGEditor)
                ' Stays empty when the instance is not a WYSIWYGEditor, so the dialog then lists
                ' no additional buttons.
                Dim names As New ArrayList()

                If editor IsNot Nothing Then
                    For Each b As CustomButton In editor.ToolbarCustomButtons
                        names.Add(b.Name)
                    Next
                End If

                Dim fbl As New FrmButtonList()
                fbl.StartPosition = FormStartPosition.CenterParent
                fbl.AdditionalButtons = DirectCast(names.ToArray(GetType(String)), String())
                ' DirectCast throws InvalidCastException unless value is a String() or Nothing.
                fbl.SetSelectectButtons(DirectCast(value, String()))

                Dim re As DialogResult = fbl.ShowDialog()
                If re = DialogResult.OK Then
                    value = fbl.GetSelectedButtons()
                End If
                ' ShowDialog does not dispose the form, so it is released here whichever button
                ' closed it.
                fbl.Dispose()

            End If
        End If

        ' Without a context, an instance, a provider or the editor service, no dialog is shown and
        ' the value returns unchanged.
        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If (Not (context Is Nothing)) AndAlso (Not (context.Instance Is Nothing)) Then
            Return UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)

    End Function
End Class
End Namespace
