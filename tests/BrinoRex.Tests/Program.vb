Imports System.Reflection

''' <summary>
''' Runs the program's own code for the tests: on one thread, since the default forms (My.Forms)
''' belong to the thread that made them, with a fresh copy of message.ah and an empty registry
''' (test.runsettings gives the tests a home, and so a registry, of their own).
''' </summary>
Friend Module Program
    Private ReadOnly _oQueue As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private _sDataPath As String

    Sub New()
        Dim oThread As New Threading.Thread(Sub()
                                                For Each oAction As Action In _oQueue.GetConsumingEnumerable()
                                                    oAction()
                                                Next
                                            End Sub)
        oThread.IsBackground = True
        oThread.SetApartmentState(Threading.ApartmentState.STA)
        oThread.Start()
    End Sub

    ''' <summary>
    ''' Runs oTest on the forms' thread after a fresh start: an empty registry, a new copy of
    ''' message.ah, no forms and no messages shown.
    ''' </summary>
    Sub Run(ByVal oTest As Action)
        Dim oError As Exception = Nothing
        Using oDone As New Threading.ManualResetEventSlim()
            _oQueue.Add(Sub()
                            Try
                                Fresh()
                                oTest()
                            Catch ex As Exception
                                oError = ex
                            End Try
                            Global.BrinoRex.My.MyProject.Forms.frmPrisavik = Nothing
                            Global.BrinoRex.My.MyProject.Forms.frmAH = Nothing
                            IO.File.Delete(_sDataPath)
                            oDone.Set()
                        End Sub)
            oDone.Wait()
        End Using
        If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
    End Sub

    Private Sub Fresh()
        Dim oRegEdit As New clsRegEdit
        oRegEdit.DeleteRegSubKey("Prisavik")
        _sDataPath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".ah")
        IO.File.Copy(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Program).Assembly.Location), "message.ah"), _sDataPath)
        g_oConn = Activator.CreateInstance(g_oConn.GetType(), "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _sDataPath)
        g_sLastMessage = New String(3) {}
        g_bShowLastMessage = False
        g_oFont = New Font("Verdana", 10, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' Shows the main form as My.Application does and returns it.
    ''' </summary>
    Function Start() As frmAH
        Global.BrinoRex.My.MyProject.Forms.frmAH.Show()
        Return Global.BrinoRex.My.MyProject.Forms.frmAH
    End Function

    Function Popup() As frmPrisavik
        Return Global.BrinoRex.My.MyProject.Forms.frmPrisavik
    End Function

    ''' <summary>
    ''' Lets the forms' timers and messages run until bDone holds, for ten seconds at most.
    ''' </summary>
    Function WaitFor(ByVal bDone As Func(Of Boolean)) As Boolean
        Dim oUntil As Date = Now.AddSeconds(10)
        Do Until bDone() OrElse Now > oUntil
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return bDone()
    End Function

    Function Scalar(ByVal sSql As String) As Object
        Using oConn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & _sDataPath)
            oConn.Open()
            Using oCommand As New Mono.Data.Sqlite.SqliteCommand(sSql, oConn)
                Return oCommand.ExecuteScalar()
            End Using
        End Using
    End Function

    Function Param(ByVal sName As String) As String
        Return New clsRegEdit().GetRegKeyValue("Param\" & sName, sName)
    End Function

    ''' <summary>
    ''' Raises a mouse event (MouseMove, MouseDown, MouseUp, MouseEnter, MouseLeave) on the form at
    ''' oPoint, as the pointer would.
    ''' </summary>
    Sub Mouse(ByVal oForm As Form, ByVal sEvent As String, ByVal oPoint As Point)
        GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, New Object() {New MouseEventArgs(MouseButtons.Left, 1, oPoint.X, oPoint.Y, 0)})
    End Sub

    Function Field(ByVal oPopup As frmPrisavik, ByVal sName As String) As Object
        Return GetType(frmPrisavik).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oPopup)
    End Function

    ''' <summary>
    ''' Moves onto the popup's button (Close, Stop, Before, Next) and presses it.
    ''' </summary>
    Sub Press(ByVal oPopup As frmPrisavik, ByVal sButton As String)
        Dim oLocation As Point = Field(oPopup, "_oPoint" & sButton & "ButtonLocation")
        Dim oSize As Size = Field(oPopup, "_oSize" & sButton & "ButtonSize")
        Dim oCenter As New Point(oLocation.X + oSize.Width \ 2, oLocation.Y + oSize.Height \ 2)
        Mouse(oPopup, "MouseMove", oCenter)
        Mouse(oPopup, "MouseDown", oCenter)
    End Sub
End Module
