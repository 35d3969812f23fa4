''' <summary>
''' Reads, writes and deletes string values under HKEY_CURRENT_USER\SOFTWARE. Each method first
''' resets the shared _registryKey field to the current-user root, so the methods can be called in
''' any order. Writing goes down a path of up to four nested keys, opening each level for write
''' access or creating it if it is missing, and then stores the value. Reading and deleting each
''' open one path and close that key afterwards.
''' </summary>
Public Class clsRegEdit
    Dim _registryKey As Microsoft.Win32.RegistryKey

    ''' <summary>
    ''' Returns True when the value read back, trimmed, equals the trimmed sValue. Except in the
    ''' startup case, the value goes into an extra child key named sKey under the deepest level, and
    ''' the value itself is also named sKey. For example, top "A", sub "B", blank lower levels and
    ''' key "K" stores value K under SOFTWARE\A\B\K.
    ''' </summary>
    Public Function WriteRegKeyAndValue(ByVal sTopSubKey As String, ByVal sSubKey As String, ByVal sSubSubKey As String, ByVal sSubSubSubKey As String, ByVal sKey As String, ByVal sValue As String, Optional ByVal bStartUp As Boolean = False) As Boolean
        Dim subKey As Microsoft.Win32.RegistryKey
        Dim bSuccess As Boolean = False
        _registryKey = Microsoft.Win32.Registry.CurrentUser
        subKey = _registryKey.OpenSubKey("SOFTWARE\" & sTopSubKey, True)

        If subKey Is Nothing Then
            subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey)
        End If

        If Not subKey Is Nothing Then
            subKey = _registryKey.OpenSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey, True)
            If subKey Is Nothing Then
                subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey)
            End If
            ' A blank third level skips the fourth level entirely, even if sSubSubSubKey is
            ' filled.
            If Trim(sSubSubKey) <> "" Then
                If Not subKey Is Nothing Then
                    subKey = _registryKey.OpenSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey, True)
                    If subKey Is Nothing Then
                        subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey)
                    End If
                    If Trim(sSubSubSubKey) <> "" Then
                        If Not subKey Is Nothing Then
                            subKey = _registryKey.OpenSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey & "\" & sSubSubSubKey, True)
                            If subKey Is Nothing Then
                                subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey & "\" & sSubSubSubKey)
                            End If
                            If Not subKey Is Nothing Then
                                ' bStartUp only has an effect when all four levels are given. In
                                ' that case the value is set directly on the fourth-level key
                                ' instead of on a child named sKey.
                                If Not bStartUp Then
                                    subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey & "\" & sSubSubSubKey & "\" & sKey)
                                    If Not subKey Is Nothing Then
                                        subKey.SetValue(sKey, sValue)
                                    End If
                                Else
                                    If Not subKey Is Nothing Then
                                        subKey.SetValue(sKey, sValue)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If Not subKey Is Nothing Then
                            subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sSubSubKey & "\" & sKey)
                            If Not subKey Is Nothing Then
                                subKey.SetValue(sKey, sValue)
                            End If
                        End If
                    End If
                End If
            Else
                If Not subKey Is Nothing Then
                    ' A blank sSubKey creates no sKey child, so the value is set on the key
                    ' obtained at the second step.
                    If sSubKey.Trim <> "" Then
                        subKey = _registryKey.CreateSubKey("SOFTWARE\" & sTopSubKey & "\" & sSubKey & "\" & sKey)
                    End If
                    If Not subKey Is Nothing Then
                        subKey.SetValue(sKey, sValue)
                    End If
                End If
            End If
        End If
        ' The check reads from whichever key subKey last pointed to. Trim turns the returned
        ' object into a string before comparing.
        bSuccess = (Trim(subKey.GetValue(sKey)) = Trim(sValue))
        Return bSuccess
    End Function

    Public Function GetRegKeyValue(ByVal sSubKey As String, ByVal sKey As String, Optional ByVal bStartUp As Boolean = False) As String
        Dim subKey As Microsoft.Win32.RegistryKey
        Dim strValue As String = ""
        _registryKey = Microsoft.Win32.Registry.CurrentUser
        If Not bStartUp Then
            ' Non-startup reads prepend the fixed Prisavik folder, so sSubKey is relative to it.
            subKey = _registryKey.OpenSubKey("SOFTWARE\Prisavik\" & sSubKey, True)
        Else
            subKey = _registryKey.OpenSubKey("SOFTWARE\" & sSubKey, True)
        End If
        If Not subKey Is Nothing Then
            ' If the value is absent, GetValue gives Nothing and Trim turns it into an empty
            ' string. A missing key also returns an empty string.
            strValue = Trim(subKey.GetValue(sKey))
            subKey.Close()
        End If
        Return strValue
    End Function

    Public Function DeleteRegSubKey(ByVal sSubKey As String, Optional ByVal sKey As String = "") As Boolean
        Dim subKey As Microsoft.Win32.RegistryKey
        Dim bDeleted As Boolean = False
        _registryKey = Microsoft.Win32.Registry.CurrentUser
        subKey = _registryKey.OpenSubKey("SOFTWARE\" & sSubKey, True)
        If Not subKey Is Nothing Then
            ' An empty sKey removes the whole key with all its children. Otherwise only the named
            ' value is removed. The result is False only when the key could not be opened.
            If sKey = "" Then
                _registryKey.DeleteSubKeyTree("SOFTWARE\" & sSubKey)
                bDeleted = True
            Else
                ' If no value with this name exists, DeleteValue throws instead of returning
                ' False.
                subKey.DeleteValue(sKey)
                bDeleted = True
            End If
            subKey.Close()
        End If
        Return bDeleted
    End Function
End Class
