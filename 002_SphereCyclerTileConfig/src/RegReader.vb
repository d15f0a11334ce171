' Wraps the Win32 registry for the rest of the program: callers pick a root hive from the enum and
' pass a subkey path. Each public method maps that hive to a root key, rewrites the path, and then
' opens or creates the subkey. WriteValue needs the key to exist already, so CreateKey has to run
' before it on a new key.
Imports Microsoft.Win32

Public Class RegReader

    Public Enum _RegistryHive
        _ClassesRoot
        _CurrentConfig
        _CurrentUser
        _DynData
        _LocalMachine
        _PerformanceData
        _Users
    End Enum

    ''' <summary>
    ''' Maps each enum member to the matching root key; a value outside the enum falls through and
    ''' returns Nothing.
    ''' </summary>
    Private Shared Function RegistryHiveConv(ByVal InHive As _RegistryHive) As RegistryKey

        Select Case InHive

            Case _RegistryHive._ClassesRoot
                Return Registry.ClassesRoot

            Case _RegistryHive._CurrentConfig
                Return Registry.CurrentConfig

            Case _RegistryHive._CurrentUser
                Return Registry.CurrentUser

            Case _RegistryHive._DynData
                Return Registry.DynData

            Case _RegistryHive._LocalMachine
                Return Registry.LocalMachine

            Case _RegistryHive._PerformanceData
                Return Registry.PerformanceData

            Case _RegistryHive._Users
                Return Registry.Users

        End Select

    End Function

    Public Shared Function KeyExistis(ByVal InRegistryHive As _RegistryHive, ByVal InSubKey As String) As Boolean

        ' A path with no doubled backslash has each single one doubled, so "Software\App" becomes
        ' "Software\\App"; a path that already contains "\\" is kept as it is.
        If InStr(InSubKey, "\\") = 0 Then
            InSubKey = Replace(InSubKey, "\", "\\")
        End If

        Using TempKey As RegistryKey = RegistryHiveConv(InRegistryHive).OpenSubKey(InSubKey)
            ' OpenSubKey gives Nothing for a missing key, so that case yields False. This method
            ' has no Try, so other exceptions reach the caller.
            Return (Not (IsNothing(TempKey)))
        End Using

    End Function

    Public Shared Function CreateKey(ByVal InRegistryHive As _RegistryHive, ByVal InSubKey As String) As Boolean

        Try

            If InStr(InSubKey, "\\") = 0 Then
                InSubKey = Replace(InSubKey, "\", "\\")
            End If

            ' Opens the key if it already exists or creates it, so True means the key is present
            ' either way. Any exception gives False.
            Using TempKey As RegistryKey = RegistryHiveConv(InRegistryHive).CreateSubKey(InSubKey)
                Return True
            End Using

        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Shared Function WriteValue(ByVal InRegistryHive As _RegistryHive, ByVal InSubKey As String, ByVal InValueName As String, ByVal InValue As String) As Boolean

        Try

            If InStr(InSubKey, "\\") = 0 Then
                InSubKey = Replace(InSubKey, "\", "\\")
            End If

            ' A missing key leaves TempKey as Nothing, and SetValue then throws. The Catch turns
            ' that into False.
            Using TempKey As RegistryKey = RegistryHiveConv(InRegistryHive).OpenSubKey(InSubKey, True)
                TempKey.SetValue(InValueName, InValue)
            End Using
            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Shared Function ReadValue(ByVal InRegistryHive As _RegistryHive, ByVal InSubKey As String, ByVal InValueName As String, _
                                      Optional ByVal DefaultValue As String = "") As String

        Try

            If InStr(InSubKey, "\\") = 0 Then
                InSubKey = Replace(InSubKey, "\", "\\")
            End If

            ' The key is opened for writing. A missing key or a failed open lands in the Catch and
            ' returns "" rather than DefaultValue. A missing value in an existing key returns
            ' DefaultValue.
            Using TempKey As RegistryKey = RegistryHiveConv(InRegistryHive).OpenSubKey(InSubKey, True)
                Return CStr(TempKey.GetValue(InValueName, DefaultValue))
            End Using

        Catch ex As Exception

            Return ""

        End Try

    End Function

End Class
