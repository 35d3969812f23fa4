''' <summary>
''' Holds the program-wide state: the Jet OLE DB connection to message.ah in the startup folder,
''' bitmaps and icons, drawing colour and font settings, form flags and the current message's
''' fields. It also wraps user32 calls so SetForegroundTopMostWindow can raise whichever window
''' currently has focus to the top of the Z order.
''' </summary>
Module modMain

    'Globals
    Public g_sMessage As String
    Public g_Executing_Assembly As System.Reflection.Assembly
    Public g_sNameSpace As String

    'Database Connection
    Public g_strAppPath As String = Application.StartupPath()
    Public g_strConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & g_strAppPath & "\message.ah"
    ''' <summary>
    ''' The connection is created when the module initialises but is not opened here, so callers
    ''' must open and close it around each use.
    ''' </summary>
    Public g_oConn As New System.Data.OleDb.OleDbConnection(g_strConnectionString)

    'Bitmaps
    Public g_oBitMapAH As Bitmap
    Public g_oBitMapClose As Bitmap
    Public g_oBitMapStop As Bitmap
    Public g_oBitMapNext As Bitmap
    Public g_oBitMapBefore As Bitmap


    'Icons
    Public g_oIcoLock As Icon
    Public g_oIcoAH As Icon

    'Pop-Up Menu
    Public g_sLastMessage(3) As String
    ''' <summary>
    ''' A VB bound of 3 gives four slots, indices 0 to 3.
    ''' </summary>
    Public g_sLastCaptionMessage(3) As String
    Public g_nShine As Integer

    'Picture Color
    Public g_nRed As Integer = 0
    Public g_nGreen As Integer = 0
    Public g_nBlue As Integer = 0

    Public g_oFont As New Font("Verdana", 10, FontStyle.Bold)
    Public g_oFontColor As Color
    Public g_bFontColorSelected As Boolean = False
    Public g_oStringFormat As New Drawing.StringFormat()

    'Form Globals
    Public g_bStop As Boolean = False
    Public g_bShowPicture As Boolean = False
    Public g_bShowSystemBaloon As Boolean = False
    Public g_bShowLastMessage As Boolean = False

    Public g_nMessageIDY As Integer = 0
    Public g_nMessageIDD As Integer = 0
    Public g_nMessageNumber As Integer = 0
    Public g_sMessageCaption As String = ""
    Public g_sMessageType As String = ""
    Public g_sOrderType As String = ""


    Private FW As IntPtr
    Private ClassName As String
    Private Res As Integer
    Public Declare Function BringWindowToTop Lib "user32" (ByVal hwnd As IntPtr) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" () As IntPtr
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As IntPtr, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    Public Sub SetForegroundTopMostWindow()

        ' Any exception from the native calls is caught and ignored, so this sub never throws.
        Try
            FW = GetForegroundWindow
            ' GetClassNameA writes into this buffer, so it must be pre-sized; the 255 limit leaves
            ' room for the terminator, and Res, the count copied, trims the padding.
            ClassName = Space(256)
            Res = GetClassName(FW, ClassName, 255)
            ClassName = Left$(ClassName, Res)

            Res = BringWindowToTop(FW)
        Catch ex As Exception
        End Try

    End Sub


End Module
