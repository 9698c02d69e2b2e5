' Finds the current release and product of a CAD application from the registry and reads or writes
' values under its keys. GetACADreg follows two CurVer values under the user hive to build the
' release path, then reads the install location and product name from the machine hive and the
' current profile name from the user hive. Setenv and Getenv each call it first, so their key
' paths always use freshly read release names.
Imports Microsoft.Win32

Namespace Utility
Public Class RegistryTool
    ''' <summary>
    ''' Shared, process-wide values that GetACADreg fills; every call overwrites them and nothing
    ''' locks them.
    ''' </summary>
    Public Shared ACADregCurVer1 As String
    Public Shared ACADregCurVer2 As String
    Public Shared ACADregLocation As String
    Public Shared ACADregProductName As String
    Public Shared ACADCurrentProfileName As String

    ''' <summary>
    ''' Each step's CurVer value names the next subkey, so the steps must run in order. A missing
    ''' key makes OpenSubKey return Nothing; the following GetValue call then throws, the catch
    ''' returns False, and fields set before the failure keep their new values.
    ''' </summary>
    Public Shared Function GetACADreg() As Boolean

        Dim regA As RegistryKey
        Try
            regA = Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD")
            ACADregCurVer1 = regA.GetValue("CurVer")
            regA.Close()

            regA = Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD\" + _
                                                               ACADregCurVer1)

            ACADregCurVer2 = regA.GetValue("CurVer")
            regA.Close()

            regA = Registry.LocalMachine.OpenSubKey("Software\Autodesk\AutoCAD\" + _
                                                                ACADregCurVer1 + "\" + _
                                                                ACADregCurVer2)
            ACADregLocation = regA.GetValue("AcadLocation")
            regA.Close()

            regA = Registry.LocalMachine.OpenSubKey("Software\Autodesk\AutoCAD\" + _
                                                    ACADregCurVer1 + "\" + _
                                                    ACADregCurVer2)
            ACADregProductName = regA.GetValue("ProductName")
            regA.Close()


            regA = Registry.CurrentUser.OpenSubKey("Software\Autodesk\AutoCAD\" + _
                                                    ACADregCurVer1 + "\" + _
                                                    ACADregCurVer2 + "\Profiles")

            ' An empty name reads the key's default, unnamed value.
            ACADCurrentProfileName = regA.GetValue("")
            regA.Close()

            Return True

        Catch ex As Exception

            Return False

        Finally

        End Try

    End Function
    Public Shared Function Setenv(ByVal VarName As String, ByVal Value As String) As Boolean
        ' The result is ignored, so the path is built from whatever the shared fields currently
        ' hold.
        GetACADreg()
        ' Open Registry Key
        Dim regA As RegistryKey
        Dim regAkey As String
        Dim resu As Boolean
        ' Set registry key
        regAkey = "Software\Autodesk\AutoCAD\" + ACADregCurVer1 + "\" + ACADregCurVer2 + "\FixedProfile\General"

        ' Write value
        resu = False
        Try
            ' The True argument opens the key for writing; without it, SetValue throws and the
            ' function returns False.
            regA = Registry.CurrentUser.OpenSubKey(regAkey, True)
            regA.SetValue(VarName, Value)
            regA.Close()
            resu = True
        Catch ex As Exception
            ' Could not open registry
            resu = False
        End Try
        Return resu
    End Function

    Public Shared Function Getenv(ByVal VarName As String, ByRef Result As String) As Boolean
        GetACADreg()
        ' Open Registry Key
        Dim regA As RegistryKey
        Dim regAkey As String
        ' Set registry key
        regAkey = "Software\Autodesk\AutoCAD\" + ACADregCurVer1 + "\" + ACADregCurVer2 + "\Applications\GBoringConv"


        ' The function name is assigned as the return value. It becomes True only after the read
        ' succeeds, and if the value name is absent, Result receives Nothing while the function
        ' still returns True.
        Getenv = False
        Try
            regA = Registry.LocalMachine.OpenSubKey(regAkey)

            ' Get Value
            Result = regA.GetValue(VarName)
            regA.Close()
            Getenv = True
        Catch ex As Exception
            Result = ""
        End Try

    End Function
End Class
End Namespace
