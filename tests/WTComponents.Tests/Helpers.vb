Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

' The forms share one display and the feed one port, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Helpers
    ''' <summary>
    ''' Shows vForm with ShowDialog, as a host does. A timer calls vStep until it returns True
    ''' (or 10 s pass), then closes the dialog if vStep left it open.
    ''' </summary>
    Function RunDialog(ByVal vForm As System.Windows.Forms.Form, ByVal vStep As Func(Of Boolean)) As DialogResult
        Dim mStart As Date = Now
        Dim mError As Exception = Nothing
        Using mTimer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler mTimer.Tick, Sub()
                                        Try
                                            If Not vStep() AndAlso Now < mStart.AddSeconds(10) Then Return
                                        Catch ex As Exception
                                            mError = ex
                                        End Try
                                        mTimer.Stop()
                                        If vForm.Visible Then vForm.Close()
                                    End Sub
            mTimer.Start()
            Dim mResult As DialogResult = vForm.ShowDialog()
            If mError IsNot Nothing Then Throw mError
            Return mResult
        End Using
    End Function

    ''' <summary>
    ''' Closes every message box that vAction opens, so that nothing waits for a click, and
    ''' returns how many there were.
    ''' </summary>
    Function CloseMessageBoxes(ByVal vAction As Action) As Integer
        Dim mCount As Integer = 0
        Using mTimer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler mTimer.Tick, Sub()
                                        For Each mForm As System.Windows.Forms.Form In Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                                            mCount += 1
                                            mForm.Close()
                                        Next
                                    End Sub
            mTimer.Start()
            vAction()
        End Using
        Return mCount
    End Function

    Function Find(Of T As System.Windows.Forms.Control)(ByVal vParent As System.Windows.Forms.Control, ByVal vName As String) As T
        Return CType(vParent.Controls.Find(vName, True)(0), T)
    End Function

    Function TempFile(ByVal vText As String) As String
        Dim mPath As String = Path.GetTempFileName()
        File.WriteAllText(mPath, vText)
        Return mPath
    End Function
End Module

''' <summary>
''' Serves one answer to every request on UPDATE_URL until disposed, and keeps the paths asked
''' for. Mono reads the settings of the entry program's config, which a test AppDomain has not,
''' so UPDATE_URL keeps its default, http://localhost:8765/.
''' </summary>
Friend Class FeedServer
    Implements IDisposable

    Private ReadOnly _Listener As New HttpListener
    Public ReadOnly Paths As New List(Of String)

    Public Sub New(ByVal vBody As String)
        _Listener.Prefixes.Add("http://localhost:8765/")
        _Listener.Start()
        Dim mThread As New Thread(Sub()
                                      Try
                                          Do
                                              Dim mContext As HttpListenerContext = _Listener.GetContext()
                                              SyncLock Paths
                                                  Paths.Add(mContext.Request.Url.PathAndQuery)
                                              End SyncLock
                                              Dim mBytes As Byte() = Encoding.UTF8.GetBytes(vBody)
                                              mContext.Response.OutputStream.Write(mBytes, 0, mBytes.Length)
                                              mContext.Response.Close()
                                          Loop
                                      Catch ex As Exception
                                      End Try
                                  End Sub)
        mThread.IsBackground = True
        mThread.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Listener.Close()
    End Sub
End Class
