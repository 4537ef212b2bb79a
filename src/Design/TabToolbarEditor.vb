' Edits the editor's tab list, a List(Of ISTab), in a modal FrmTabBuilder. On OK, EditValue
' replaces the value with the builder's Tabs and reports the change to the designer. On cancel, it
' returns the original list.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design

Namespace Design
Class TabToolbarEditor
    Inherits UITypeEditor

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object


        If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
            Dim editorService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

            If Not (editorService Is Nothing) Then
                ' Unlike the buttons editor this uses DirectCast, so any instance other than a
                ' WYSIWYGEditor throws InvalidCastException.
                Dim editor As WYSIWYGEditor = DirectCast(context.Instance, WYSIWYGEditor)
                Dim ftb As New FrmTabBuilder(editor, DirectCast(value, List(Of ISTab)))
                ftb.StartPosition = FormStartPosition.CenterParent

                Dim re As DialogResult = ftb.ShowDialog()
                If re = DialogResult.OK Then
                    value = ftb.Tabs
                    ' Raises the component-changed notification, so the designer learns that the
                    ' tabs were replaced.
                    context.OnComponentChanged()
                End If
                ftb.Dispose()

            End If
        End If

        Return value
    End Function

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If (Not (context Is Nothing)) AndAlso (Not (context.Instance Is Nothing)) Then
            Return UITypeEditorEditStyle.Modal
        End If
        ' With no context or instance, the base style applies, which is None, so no dialog button
        ' appears.
        Return MyBase.GetEditStyle(context)

    End Function
End Class
End Namespace
