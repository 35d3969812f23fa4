' Reads, steps through and rewrites rows of tbl_Message over the shared connection g_oConn. The
' work is driven by globals for the message type, the order type and the current message ID of
' each type. GetData picks the next row, the previous row or a random least-shown row and returns
' its text. It also moves the selection of frmAH.mnuOrder to match, passes the ID to _oRegEdit,
' raises the row's MessageVisible count and saves it, and only then updates the global ID.
' FillMenuCombo lists rows in MessageID order, which lets GetData turn an ID into a combo index by
' subtraction. ManipulateData cleans and re-maps every row's texts through ClearMessage, and
' SetData runs a free-form UPDATE.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Public Class clsReadData
    ''' <summary>
    ''' Each successful GetData passes the new current message ID to this object under the name
    ''' MessageIDD or MessageIDY.
    ''' </summary>
    Private _oRegEdit As New clsRegEdit
    ''' <summary>
    ''' Counts consecutive failed GetData attempts. It is reset to 0 on success and after the fifth
    ''' retry, so the limit applies to each run of failures, not to the whole program lifetime.
    ''' </summary>
    Private _nGetData As Integer
    ''' <summary>
    ''' nBeforeNext selects the move. 0 steps forward from the stored ID, or picks a random
    ''' least-shown row in order K; 1 steps back; 2 steps forward. Each move wraps at the ends of
    ''' the type's ID range. Returns the display text, or an empty string or the placeholder when
    ''' reading fails.
    ''' </summary>
    Friend Function GetData(Optional ByVal nBeforeNext As Byte = 0) As String
        Dim oCommand As System.Data.OleDb.OleDbCommandBuilder
        Dim nMessageID As Integer
        Dim nRowIndex As Integer
        Dim oOleConn As System.Data.OleDb.OleDbDataAdapter
        Dim oDs As DataSet
        Dim oDr1 As DataRow
        Dim oDt As DataTable
        Dim strSQL As String
        Try
            strSQL = ""
            nMessageID = 0
            nRowIndex = 0
            ' The bounds below treat type D IDs as running from 6238 to 8236, and the ID is preset
            ' so the ±1 in the query wraps round. Stepping back from 6238 sets 8237, so the query
            ' asks for 8236; stepping forward from 8236 sets 6237, so it asks for 6238.
            If g_sMessageType = "D" Then
                If g_nMessageIDD > 0 Then
                    nMessageID = g_nMessageIDD
                Else
                    ' With no stored position, the first read asks for 6238.
                    nMessageID = 6237
                End If
                If nBeforeNext = 0 And nMessageID >= 8236 Then
                    nMessageID = 6237
                ElseIf nBeforeNext = 1 Then
                    If nMessageID <= 6238 Then
                        nMessageID = 8237
                    End If
                ElseIf nBeforeNext = 2 Then
                    If nMessageID >= 8236 Then
                        nMessageID = 6237
                    End If
                End If
            Else
                ' For other types a stored 0 means no position, and with nBeforeNext 0 it leads to
                ' the parameterized query for the type's first row. Stepping forward from 6237
                ' resets to 0, so the query asks for ID 1. Stepping back from 1 sets 6238, so it
                ' asks for 6237.
                nMessageID = g_nMessageIDY
                If nBeforeNext = 0 And nMessageID >= 6237 Then
                    nMessageID = 0
                ElseIf nBeforeNext = 1 Then
                    If nMessageID <= 1 Then
                        nMessageID = 6238
                    End If
                ElseIf nBeforeNext = 2 Then
                    If nMessageID >= 6237 Then
                        nMessageID = 0
                    End If
                End If
            End If
            ' Only nBeforeNext 0 honours order K; the explicit previous and next moves always go
            ' by ID.
            If nBeforeNext = 0 Then
                If g_sOrderType = "K" Then
                    ' Least-shown rows come first, because MessageVisible rises by one on each
                    ' read below. Ties are ordered by the last eight characters of MessageTurkish,
                    ' which for text converted by ManipulateData end with the three-character
                    ' suffix it appends.
                    strSQL = "select top 7 * from tbl_Message Where MessageType=? order by MessageVisible ASC, Mid(MessageTurkish,len(MessageTurkish)-7) ASC"
                    ' Rand(0, 6) picks one of the 7 rows. If fewer rows come back,
                    ' Rows(nRowIndex) may throw and the Catch path runs.
                    nRowIndex = Rand(0, 6)
                Else
                    If nMessageID = 0 Then
                        strSQL = "select top 1 * from tbl_Message Where MessageType=? order by  MessageID ASC"
                    Else
                        ' The ID is concatenated rather than bound, so only the two MessageType
                        ' queries contain a ? and get a parameter below.
                        strSQL = "select top 1 * from tbl_Message Where MessageID=" & nMessageID + 1
                    End If
                End If
            ElseIf nBeforeNext = 1 Then
                strSQL = "select * from tbl_Message Where MessageID=" & nMessageID - 1
            ElseIf nBeforeNext = 2 Then
                strSQL = "select * from tbl_Message Where MessageID=" & nMessageID + 1
            End If
            oOleConn = New System.Data.OleDb.OleDbDataAdapter(strSQL, g_oConn)
            ' OleDb binds parameters by position, so the single ? receives the message type
            ' whatever name is given here.
            If InStr(strSQL, "?") > 0 Then
                oOleConn.SelectCommand.Parameters.AddWithValue("@MessageType", g_sMessageType)
            End If
            oDs = New DataSet("tbl_Message")
            ' Fill opens g_oConn itself when it is closed and leaves it in the state it found it.
            oOleConn.Fill(oDs, "tbl_Message")
            oDt = oDs.Tables("tbl_Message")
            ' nRowIndex stays 0 except in order "K". An empty result throws here.
            oDr1 = oDt.Rows(nRowIndex)

            If g_sMessageType = "D" Then
                ' Stored text holds apostrophes as |, which ClearMessage makes from Chr(145) and
                ' Chr(146), so they are turned back into ' here. The late-bound Replace fails on a
                ' null column and sends control to the Catch block.
                GetData = oDr1.Item("MessageNumber") & " - " & oDr1.Item("MessageTurkish").replace("|", "'")
            Else
                ' Other types return both texts joined by ###, Arabic first.
                GetData = oDr1.Item("MessageNumber") & " - " & oDr1.Item("MessageArabic").replace("|", "'") & "###" & oDr1.Item("MessageTurkish").replace("|", "'")
            End If

            ' The ID is re-read from the row because order K and the first-row query don't follow
            ' nMessageID.
            nMessageID = oDr1.Item("MessageID")
            g_sMessageCaption = oDr1.Item("MessageCaption")

            If g_sMessageType = "D" Then
                ' Turns the ID into a combo index, which holds only if FillMenuCombo listed the
                ' rows contiguously in MessageID order. ID 6238 maps to index 0 for type D, and ID
                ' 1 maps to index 0 otherwise.
                frmAH.mnuOrder.SelectedIndex = nMessageID - 6237 - 1
                _oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", "MessageIDD", nMessageID, False)
            Else
                frmAH.mnuOrder.SelectedIndex = nMessageID - 1
                _oRegEdit.WriteRegKeyAndValue("Prisavik", "Param", "", "", "MessageIDY", nMessageID, False)
            End If

            ' This per-read count feeds the order K query, which favours the rows with the lowest
            ' count.
            oDr1.Item("MessageVisible") = oDr1.Item("MessageVisible") + 1
            ' The command builder derives the UPDATE from the select, which therefore has to
            ' return the table's key column. Update then writes back only the changed row.
            oCommand = New OleDb.OleDbCommandBuilder(oOleConn)
            oCommand.GetUpdateCommand()
            oOleConn.Update(oDs, "tbl_Message")
            oOleConn.Dispose()
            ' The global position moves only after the save succeeds, so any failure above leaves
            ' the previous ID in place for the retry.
            If g_sMessageType = "D" Then
                g_nMessageIDD = nMessageID
            Else
                g_nMessageIDY = nMessageID
            End If
            _nGetData = 0
        Catch
            GetData = ""
            ' Error 5 ends the program. If message.ah is missing from g_strAppPath it shows a
            ' data-file message; otherwise it asks the user to install and run the program as
            ' administrator.
            If Err.Number = 5 Then
                If Dir(g_strAppPath & "\message.ah") = "" Then
                    MsgBox("Data dosyası bulunamadı.", MsgBoxStyle.Critical, "Data Dosyası")
                    End
                End If
                MsgBox("Vista ve üzeri işletim sistemlerinde programın yönetici olarak kurulması ve çalıştırılması gerekmektedir. " & vbCrLf & vbCrLf & _
                       "Lütfen programı kapatarak 'PRISAVIK Kurulum Programı' üzerinde sağ tıklayıp 'Run As Administrator/Yönetici Olarak Çalıştır' seçeneği ile kurulumu tekrar başlatın. " & vbCrLf & vbCrLf & _
                       "Kurulumu bu şekilde tamamladığınız halde program bu hatayı tekrar veriyorsa lütfen programı kapatıp kurulmuş olan 'PRISAVIK Programı' üzerinde sağ tıklayarak 'Run As Administrator/Yönetici Olarak Çalıştır' seçeneği ile programı tekrar çalıştırın." & vbCrLf & vbCrLf & _
                       "Sorun devam ederse lütfen menüden Hata Bildirim formuna girerek detaylı bildirim yapın.", MsgBoxStyle.Critical, "Yönetici Olarak Çalıştır")
                End
            Else
                ' Retries with nBeforeNext 0 up to five times in a row and returns the retry's
                ' result, which is the placeholder once five retries in a row have failed.
                If _nGetData < 5 Then
                    _nGetData = _nGetData + 1
                    GetData = "|                       |€ƒ€"
                    ' GetData followed by an argument is a recursive call here, not an index into
                    ' the return variable. The placeholder set on the line above is replaced by
                    ' whatever the retry returns.
                    GetData = GetData(0)
                Else
                    ' Reset so the next outside call gets a fresh set of five retries.
                    _nGetData = 0
                    GetData = "|                       |€ƒ€"
                End If
            End If
        End Try
    End Function
    ''' <summary>
    ''' Builds the UPDATE by plain concatenation, so field names go in as written and each value
    ''' must already be in SQL form, with quotes for text. Unlike the adapters, it opens g_oConn
    ''' itself, so the connection must be closed on entry because opening an open OleDbConnection
    ''' throws. The returned string is the reader object's ToString, not a row count or any data.
    ''' </summary>
    Friend Function SetData(ByVal sFieldName As String, ByVal sFieldValue As String, ByVal sQueryFieldName As String, ByVal sQueryFieldValue As String) As String
        Dim sSQL As String
        Dim oCmd As OleDb.OleDbCommand
        Dim sQuery As String
        sSQL = ""
        g_oConn.Open()
        sQuery = "Update tbl_Message Set " & sFieldName & "=" & sFieldValue & " Where " & sQueryFieldName & "=" & sQueryFieldValue
        oCmd = New System.Data.OleDb.OleDbCommand(sQuery, g_oConn)
        sSQL = oCmd.ExecuteReader().ToString
        oCmd.Dispose()
        g_oConn.Close()
        SetData = sSQL
    End Function

    ''' <summary>
    ''' Lists every row of the current message type as caption --&gt;number in MessageID order, the
    ''' order GetData relies on when it sets SelectedIndex from an ID.
    ''' </summary>
    Friend Sub FillMenuCombo()
        Dim nComboIndex As Integer
        Dim oOleConn As System.Data.OleDb.OleDbDataAdapter
        Dim oDs As DataSet
        Dim oDt As DataTable
        Dim oDr1 As DataRow
        Dim sItemName As String
        nComboIndex = 0
        sItemName = ""
        Try 'fill the combo with menu captions 
            oOleConn = New System.Data.OleDb.OleDbDataAdapter("select * from tbl_Message " & _
                " Where MessageType=? Order By MessageID", g_oConn)
            oOleConn.SelectCommand.Parameters.AddWithValue("@MessageType", g_sMessageType)
            oDs = New DataSet("tbl_Message")
            oOleConn.Fill(oDs, "tbl_Message")
            oDt = oDs.Tables("tbl_Message")
            ' The list is cleared only after Fill succeeds, so a failed query leaves the previous
            ' items in place.
            frmAH.mnuOrder.Items.Clear()
            ' Equivalent to index < Count: the loop runs once per row and not at all on an empty
            ' table.
            Do While oDt.Rows.Count >= nComboIndex + 1
                oDr1 = oDt.Rows(nComboIndex)
                nComboIndex = nComboIndex + 1
                Try
                    sItemName = oDr1.Item("MessageCaption") & " -->" & oDr1.Item("MessageNumber")
                    frmAH.mnuOrder.Items.Add(sItemName)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Loop
            oOleConn.Dispose()
        Catch
            ' Error 5 ends the program with the same two messages as GetData; any other error
            ' returns quietly.
            If Err.Number = 5 Then
                If Dir(g_strAppPath & "\message.ah") = "" Then
                    MsgBox("Data dosyası bulunamadı.", MsgBoxStyle.Critical, "Data Dosyası")
                    End
                End If
                MsgBox("Vista ve üzeri işletim sistemlerinde programın yönetici olarak kurulması ve çalıştırılması gerekmektedir. " & vbCrLf & vbCrLf & _
                       "Lütfen programı kapatarak 'PRISAVIK Kurulum Programı' üzerinde sağ tıklayıp 'Run As Administrator/Yönetici Olarak Çalıştır' seçeneği ile kurulumu tekrar başlatın. " & vbCrLf & vbCrLf & _
                       "Kurulumu bu şekilde tamamladığınız halde program bu hatayı tekrar veriyorsa lütfen programı kapatıp kurulmuş olan 'PRISAVIK Programı' üzerinde sağ tıklayarak 'Run As Administrator/Yönetici Olarak Çalıştır' seçeneği ile programı tekrar çalıştırın." & vbCrLf & vbCrLf & _
                       "Sorun devam ederse lütfen menüden Hata Bildirim formuna girerek detaylı bildirim yapın.", MsgBoxStyle.Critical, "Yönetici Olarak Çalıştır")
                End
            Else
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns a whole number from Low to High inclusive. For 0 and 6, 7 * Rnd() lies in [0, 7), so
    ''' Int gives 0 to 6. Randomize reseeds from the system timer on every call.
    ''' </summary>
    Function Rand(ByVal Low As Long, ByVal High As Long) As Long
        Randomize()
        Rand = Int((High - Low + 1) * Rnd()) + Low
    End Function
    ''' <summary>
    ''' Bulk rewrite of every row of all message types. Each Turkish and Arabic text is cleaned by
    ''' ClearMessage, then gets a length-dependent character mapping and suffix, and the whole table
    ''' is saved in one Update at the end. Nothing checks for an earlier run, so running it again
    ''' converts already converted text a second time.
    ''' </summary>
    Sub ManipulateData()
        Dim oCommand As System.Data.OleDb.OleDbCommandBuilder
        Dim oDr As System.Data.OleDb.OleDbDataReader
        Dim oOleConn As System.Data.OleDb.OleDbDataAdapter
        Dim oDs As DataSet
        Dim odt As DataTable
        Dim odr1 As DataRow
        Dim nComboIndex As Integer
        Dim sCode As String
        Dim sEndCode As String
        Dim nFontSize As Integer
        nComboIndex = 0
        sCode = ""

        ' This adapter is kept for the final Update, and the command builder below needs its
        ' select to return the key column.
        oOleConn = New System.Data.OleDb.OleDbDataAdapter("select * from tbl_Message ", g_oConn)
        oDs = New DataSet("tbl_Message")
        oOleConn.Fill(oDs, "tbl_Message")
        odt = oDs.Tables("tbl_Message")

        Do While odt.Rows.Count >= nComboIndex + 1
            odr1 = odt.Rows(nComboIndex)
            nComboIndex = nComboIndex + 1
            Try
                ' Passing the raw item relies on late binding, and a null MessageTurkish fails the
                ' conversion to String. The Catch then shows the error, and that row's Arabic text
                ' is skipped as well.
                sCode = ClearMessage(odr1.Item("MessageTurkish"))
                ' The bucket is the length divided by 7 with integer division. 100 characters
                ' gives 14, which is below 25, so the mapping starts at 135 with the first suffix.
                ' 400 characters gives 57, which is below 75, so it starts at 133.
                Select Case Len(sCode) \ 7
                    Case Is < 25
                        nFontSize = 135
                        sEndCode = "€ƒ€"
                    Case Is < 50
                        nFontSize = 131
                        sEndCode = "€ƒŠ"
                    Case Is < 75
                        nFontSize = 133
                        sEndCode = "€‰Š"
                    Case Is < 95
                        nFontSize = 132
                        sEndCode = "Œ‰Š"
                    Case Is < 105
                        nFontSize = 134
                        sEndCode = "Œ‘Š"
                    Case Is < 135
                        nFontSize = 136
                        sEndCode = "Œ‘ƒ"
                    Case Else
                        nFontSize = 137
                        sEndCode = "ƒ‘Š"
                End Select

                ' The replacements run in order, each on the previous result, with punctuation
                ' before letters. Letters take consecutive Chr values from nFontSize, so with 135
                ' 'a' becomes Chr(135) and 'Z' Chr(188). Chr values above 127 depend on the system
                ' ANSI code page.
                sCode = Replace(sCode, "'", "`")
                sCode = Replace(sCode, "(", Chr(229))
                sCode = Replace(sCode, "!", Chr(230))
                sCode = Replace(sCode, ")", Chr(241))
                sCode = Replace(sCode, "»", Chr(247))
                sCode = Replace(sCode, "«", Chr(248))
                sCode = Replace(sCode, "…", Chr(255))
                sCode = Replace(sCode, "a", Chr(nFontSize))
                sCode = Replace(sCode, "b", Chr(nFontSize + 1))
                sCode = Replace(sCode, "c", Chr(nFontSize + 2))
                sCode = Replace(sCode, "d", Chr(nFontSize + 3))
                sCode = Replace(sCode, "e", Chr(nFontSize + 4))
                sCode = Replace(sCode, "f", Chr(nFontSize + 5))
                sCode = Replace(sCode, "g", Chr(nFontSize + 6))
                sCode = Replace(sCode, "h", Chr(nFontSize + 7))
                sCode = Replace(sCode, "ý", Chr(nFontSize + 8))
                sCode = Replace(sCode, "i", Chr(nFontSize + 9))
                sCode = Replace(sCode, "j", Chr(nFontSize + 10))
                sCode = Replace(sCode, "k", Chr(nFontSize + 11))
                sCode = Replace(sCode, "l", Chr(nFontSize + 12))
                sCode = Replace(sCode, "m", Chr(nFontSize + 13))
                sCode = Replace(sCode, "n", Chr(nFontSize + 14))
                sCode = Replace(sCode, "o", Chr(nFontSize + 15))
                sCode = Replace(sCode, "ö", Chr(nFontSize + 16))
                sCode = Replace(sCode, "p", Chr(nFontSize + 17))
                sCode = Replace(sCode, "r", Chr(nFontSize + 18))
                sCode = Replace(sCode, "s", Chr(nFontSize + 19))
                sCode = Replace(sCode, "þ", Chr(nFontSize + 20))
                sCode = Replace(sCode, "t", Chr(nFontSize + 21))
                sCode = Replace(sCode, "u", Chr(nFontSize + 22))
                sCode = Replace(sCode, "ü", Chr(nFontSize + 23))
                sCode = Replace(sCode, "v", Chr(nFontSize + 24))
                sCode = Replace(sCode, "y", Chr(nFontSize + 25))
                sCode = Replace(sCode, "z", Chr(nFontSize + 26))
                sCode = Replace(sCode, "A", Chr(nFontSize + 27))
                sCode = Replace(sCode, "B", Chr(nFontSize + 28))
                sCode = Replace(sCode, "C", Chr(nFontSize + 29))
                sCode = Replace(sCode, "D", Chr(nFontSize + 30))
                sCode = Replace(sCode, "E", Chr(nFontSize + 31))
                sCode = Replace(sCode, "F", Chr(nFontSize + 32))
                sCode = Replace(sCode, "G", Chr(nFontSize + 33))
                sCode = Replace(sCode, "H", Chr(nFontSize + 34))
                sCode = Replace(sCode, "I", Chr(nFontSize + 35))
                sCode = Replace(sCode, "Ý", Chr(nFontSize + 36))
                sCode = Replace(sCode, "J", Chr(nFontSize + 37))
                sCode = Replace(sCode, "K", Chr(nFontSize + 38))
                sCode = Replace(sCode, "L", Chr(nFontSize + 39))
                sCode = Replace(sCode, "M", Chr(nFontSize + 40))
                sCode = Replace(sCode, "N", Chr(nFontSize + 41))
                sCode = Replace(sCode, "O", Chr(nFontSize + 42))
                sCode = Replace(sCode, "Ö", Chr(nFontSize + 43))
                sCode = Replace(sCode, "P", Chr(nFontSize + 44))
                sCode = Replace(sCode, "R", Chr(nFontSize + 45))
                sCode = Replace(sCode, "S", Chr(nFontSize + 46))
                sCode = Replace(sCode, "Þ", Chr(nFontSize + 47))
                sCode = Replace(sCode, "T", Chr(nFontSize + 48))
                sCode = Replace(sCode, "U", Chr(nFontSize + 49))
                sCode = Replace(sCode, "Ü", Chr(nFontSize + 50))
                sCode = Replace(sCode, "V", Chr(nFontSize + 51))
                sCode = Replace(sCode, "Y", Chr(nFontSize + 52))
                ' The suffix is appended after all replacements, so it is never itself remapped.
                sCode = Replace(sCode, "Z", Chr(nFontSize + 53)) & sEndCode
                odr1.Item("MessageTurkish") = sCode

                sCode = ""
                ' ToString turns a null MessageArabic into an empty string. That lands in the
                ' lowest bucket and ends up as just the suffix.
                sCode = ClearMessage(odr1.Item("MessageArabic").ToString)
                ' Uses the same buckets and mapping as the Turkish text, chosen afresh from the
                ' Arabic text's own length.
                Select Case Len(sCode) \ 7
                    Case Is < 25
                        nFontSize = 135
                        sEndCode = "€ƒ€"
                    Case Is < 50
                        nFontSize = 131
                        sEndCode = "€ƒŠ"
                    Case Is < 75
                        nFontSize = 133
                        sEndCode = "€‰Š"
                    Case Is < 95
                        nFontSize = 132
                        sEndCode = "Œ‰Š"
                    Case Is < 105
                        nFontSize = 134
                        sEndCode = "Œ‘Š"
                    Case Is < 135
                        nFontSize = 136
                        sEndCode = "Œ‘ƒ"
                    Case Else
                        nFontSize = 137
                        sEndCode = "ƒ‘Š"
                End Select

                sCode = Replace(sCode, "'", "`")
                sCode = Replace(sCode, "(", Chr(229))
                sCode = Replace(sCode, "!", Chr(230))
                sCode = Replace(sCode, ")", Chr(241))
                sCode = Replace(sCode, "»", Chr(247))
                sCode = Replace(sCode, "«", Chr(248))
                sCode = Replace(sCode, "…", Chr(255))
                sCode = Replace(sCode, "a", Chr(nFontSize))
                sCode = Replace(sCode, "b", Chr(nFontSize + 1))
                sCode = Replace(sCode, "c", Chr(nFontSize + 2))
                sCode = Replace(sCode, "d", Chr(nFontSize + 3))
                sCode = Replace(sCode, "e", Chr(nFontSize + 4))
                sCode = Replace(sCode, "f", Chr(nFontSize + 5))
                sCode = Replace(sCode, "g", Chr(nFontSize + 6))
                sCode = Replace(sCode, "h", Chr(nFontSize + 7))
                sCode = Replace(sCode, "ý", Chr(nFontSize + 8))
                sCode = Replace(sCode, "i", Chr(nFontSize + 9))
                sCode = Replace(sCode, "j", Chr(nFontSize + 10))
                sCode = Replace(sCode, "k", Chr(nFontSize + 11))
                sCode = Replace(sCode, "l", Chr(nFontSize + 12))
                sCode = Replace(sCode, "m", Chr(nFontSize + 13))
                sCode = Replace(sCode, "n", Chr(nFontSize + 14))
                sCode = Replace(sCode, "o", Chr(nFontSize + 15))
                sCode = Replace(sCode, "ö", Chr(nFontSize + 16))
                sCode = Replace(sCode, "p", Chr(nFontSize + 17))
                sCode = Replace(sCode, "r", Chr(nFontSize + 18))
                sCode = Replace(sCode, "s", Chr(nFontSize + 19))
                sCode = Replace(sCode, "þ", Chr(nFontSize + 20))
                sCode = Replace(sCode, "t", Chr(nFontSize + 21))
                sCode = Replace(sCode, "u", Chr(nFontSize + 22))
                sCode = Replace(sCode, "ü", Chr(nFontSize + 23))
                sCode = Replace(sCode, "v", Chr(nFontSize + 24))
                sCode = Replace(sCode, "y", Chr(nFontSize + 25))
                sCode = Replace(sCode, "z", Chr(nFontSize + 26))
                sCode = Replace(sCode, "A", Chr(nFontSize + 27))
                sCode = Replace(sCode, "B", Chr(nFontSize + 28))
                sCode = Replace(sCode, "C", Chr(nFontSize + 29))
                sCode = Replace(sCode, "D", Chr(nFontSize + 30))
                sCode = Replace(sCode, "E", Chr(nFontSize + 31))
                sCode = Replace(sCode, "F", Chr(nFontSize + 32))
                sCode = Replace(sCode, "G", Chr(nFontSize + 33))
                sCode = Replace(sCode, "H", Chr(nFontSize + 34))
                sCode = Replace(sCode, "I", Chr(nFontSize + 35))
                sCode = Replace(sCode, "Ý", Chr(nFontSize + 36))
                sCode = Replace(sCode, "J", Chr(nFontSize + 37))
                sCode = Replace(sCode, "K", Chr(nFontSize + 38))
                sCode = Replace(sCode, "L", Chr(nFontSize + 39))
                sCode = Replace(sCode, "M", Chr(nFontSize + 40))
                sCode = Replace(sCode, "N", Chr(nFontSize + 41))
                sCode = Replace(sCode, "O", Chr(nFontSize + 42))
                sCode = Replace(sCode, "Ö", Chr(nFontSize + 43))
                sCode = Replace(sCode, "P", Chr(nFontSize + 44))
                sCode = Replace(sCode, "R", Chr(nFontSize + 45))
                sCode = Replace(sCode, "S", Chr(nFontSize + 46))
                sCode = Replace(sCode, "Þ", Chr(nFontSize + 47))
                sCode = Replace(sCode, "T", Chr(nFontSize + 48))
                sCode = Replace(sCode, "U", Chr(nFontSize + 49))
                sCode = Replace(sCode, "Ü", Chr(nFontSize + 50))
                sCode = Replace(sCode, "V", Chr(nFontSize + 51))
                sCode = Replace(sCode, "Y", Chr(nFontSize + 52))
                sCode = Replace(sCode, "Z", Chr(nFontSize + 53)) & sEndCode
                odr1.Item("MessageArabic") = sCode
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        Loop

        ' Nothing reaches the database until this single Update, which saves every row changed in
        ' the loop.
        oCommand = New OleDb.OleDbCommandBuilder(oOleConn)
        oCommand.GetUpdateCommand()
        oOleConn.Update(oDs, "tbl_Message")
        oOleConn.Dispose()
        ' Shows a finish message once the Update has returned.
        MsgBox("bitti")
    End Sub
    ''' <summary>
    ''' Normalises quotes and strips a fixed set of HTML tags before ManipulateData maps characters.
    ''' Chr(145) and Chr(146) become |, which GetData turns back into ' for display, while Chr(147)
    ''' and Chr(148) become a plain double quote. It has no declared return type, so it returns
    ''' Object. Matching is case-sensitive, so &lt;B&gt; or &lt;BR&gt; stay in the text.
    ''' </summary>
    Private Function ClearMessage(ByVal sMessage As String)
        ' Single ve doubla tırnakları düzelt
        sMessage = sMessage.Replace(Chr(145), "|").Replace(Chr(146), "|")
        sMessage = sMessage.Replace(Chr(147), Chr(34)).Replace(Chr(148), Chr(34))
        ' html taglarını temizle
        sMessage = sMessage.Replace("<sup>", "").Replace("</sup>", "")
        ' Removes the numbers 1 to 25 only when they sit in exactly this font tag; 26 and above,
        ' or other size values, stay in the text.
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">1</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">2</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">3</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">4</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">5</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">6</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">7</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">8</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">9</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">10</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">11</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">12</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">13</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">14</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">15</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">16</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">17</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">18</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">19</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">20</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">21</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">22</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">23</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">24</font>", "")
        sMessage = sMessage.Replace("<font size=" & Chr(34) & "2" & Chr(34) & ">25</font>", "")
        ' Tags are removed but their content is kept. <br> goes without leaving a space, so the
        ' words on either side join.
        sMessage = sMessage.Replace("<b>", "").Replace("</b>", "")
        sMessage = sMessage.Replace("<i>", "").Replace("</i>", "")
        sMessage = sMessage.Replace("<p>", "").Replace("</p>", "")
        sMessage = sMessage.Replace("<br>", "")
        Return sMessage
    End Function
End Class
