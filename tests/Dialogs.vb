Imports System.ComponentModel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs an action on the first open form that matches once it shows, so a test can answer a
''' modal dialog that the code under test opens. Forms need the X display that test.sh starts.
''' </summary>
Public Module Dialogs
    ' A wait that a failed test left behind is dropped, so it can't answer the next test's dialog.
    Private pending As Timer

    Public Sub WhenShown(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form))
        If pending IsNot Nothing Then pending.Stop()
        Dim t As New Timer()
        pending = t
        t.Interval = 50
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso match(f) Then
                                       t.Stop()
                                       act(f)
                                       Return
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Public Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls(name), Button).PerformClick()
    End Sub

    ''' <summary>Clicks a tool strip button of the tab builder.</summary>
    Public Sub Tool(ByVal f As Form, ByVal name As String)
        CType(f.Controls("ToolMain"), ToolStrip).Items(name).PerformClick()
    End Sub

    Public Function Tree(ByVal f As Form) As TreeView
        Return CType(f.Controls("TVTabs"), TreeView)
    End Function

    Public Function Items(ByVal f As Form, ByVal name As String) As String()
        Return CType(f.Controls(name), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    Public Sub SelectOnly(ByVal f As Form, ByVal name As String, ByVal ParamArray texts As String())
        Dim lb As ListBox = CType(f.Controls(name), ListBox)
        lb.ClearSelected()
        For Each s As String In texts
            lb.SetSelected(lb.Items.IndexOf(s), True)
        Next
    End Sub
End Module
