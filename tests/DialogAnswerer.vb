''' <summary>
''' Answers a dialog that the program opens on the test's thread: while the dialog's modal loop runs,
''' a timer on that thread finds the open form whose title starts with the given one, fills its first
''' text box when a text is given, runs the given action on it, and clicks the named button (closes it
''' when no button is named), once.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Private WithEvents m_tmr As New Timer With {.Interval = 100}
    Private ReadOnly m_strTitle As String
    Private ReadOnly m_strText As String
    Private ReadOnly m_strButton As String
    Private ReadOnly m_fill As Action(Of Form)
    Public Answered As Integer

    Public Sub New(ByVal strTitle As String, ByVal strButton As String, Optional ByVal strText As String = Nothing, Optional ByVal fill As Action(Of Form) = Nothing)
        m_strTitle = strTitle
        m_strButton = strButton
        m_strText = strText
        m_fill = fill
        m_tmr.Start()
    End Sub

    Private Sub m_tmr_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_tmr.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frm.Visible AndAlso frm.Text.StartsWith(m_strTitle) Then
                m_tmr.Stop()
                Dim controls As List(Of Control) = AllControls(frm)
                If m_strText IsNot Nothing Then controls.OfType(Of TextBox)().First().Text = m_strText
                If m_fill IsNot Nothing Then m_fill(frm)
                Answered += 1
                If m_strButton Is Nothing Then
                    frm.Close()
                Else
                    controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = m_strButton).PerformClick()
                End If
            End If
        Next
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each child As Control In parent.Controls
            list.Add(child)
            list.AddRange(AllControls(child))
        Next
        Return list
    End Function

    Private Shared ReadOnly s_work As New Concurrent.BlockingCollection(Of Action)
    Private Shared s_uiThread As Threading.Thread

    ''' <summary>
    ''' Runs a part of the program on the tests' one window thread, as on the program's main thread:
    ''' under Mono a quit that the closing of a window posts goes to the first thread that used windows.
    ''' </summary>
    Public Shared Sub OnUiThread(ByVal action As Action)
        SyncLock s_work
            If s_uiThread Is Nothing Then
                s_uiThread = New Threading.Thread(Sub()
                                                      For Each work As Action In s_work.GetConsumingEnumerable()
                                                          work()
                                                      Next
                                                  End Sub) With {.IsBackground = True}
                s_uiThread.SetApartmentState(Threading.ApartmentState.STA)
                s_uiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Using done As New Threading.ManualResetEventSlim
            s_work.Add(Sub()
                           Try
                               action()
                           Catch ex As Exception
                               failure = ex
                           End Try
                           done.Set()
                       End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmr.Dispose()
    End Sub

End Class
