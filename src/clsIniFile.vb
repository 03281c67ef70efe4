Imports System
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports log4net
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Tools.clsIniFile class
''' </summary>
''' <remarks>Provides processing and representation for the application/product .ini file</remarks>
Public Class clsIniFile

#Region "API Calls"
    ''' <summary>
    ''' This method retrieves the specified configuration value from the .ini file.
    ''' </summary>
    ''' <param name="section">configuration section name</param>
    ''' <param name="key">configuration key name</param>
    ''' <param name="def">default configuration value</param>
    ''' <param name="retVal">configuration value string builder</param>
    ''' <param name="size">string builder size value</param>
    ''' <param name="filePath">.ini file location</param>
    <DllImport("kernel32")>
    Private Shared Function GetPrivateProfileString(ByVal [section] As String, ByVal [key] As String, ByVal def As String, ByVal retVal As StringBuilder, ByVal size As Integer, ByVal filePath As String) As Integer
    End Function

    ''' <summary>
    ''' This method sets the specified configuration value in the .ini file.
    ''' </summary>
    ''' <param name="lpSectionName">configuration section name</param>
    ''' <param name="lpKeyName">configuration key name</param>
    ''' <param name="lpString">configuration value string</param>
    ''' <param name="filePath">.ini file location</param>
    <DllImport("kernel32")>
    Private Shared Function WritePrivateProfileString(ByVal lpSectionName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal filePath As String) As Integer
    End Function

    ''' <summary>
    ''' This method sets the specified configuration section in the .ini file.
    ''' </summary>
    ''' <param name="lpSectionName">configuration section name</param>
    ''' <param name="lpKeyValues">configuration key values string</param>
    ''' <param name="filePath">.ini file location</param>
    <DllImport("kernel32")>
    Private Shared Function WritePrivateProfileSection(ByVal lpSectionName As String, ByVal lpKeyValues As String, ByVal filePath As String) As Integer
    End Function

    ''' <summary>
    ''' This method returns the names of all configuration sections in the .ini file.
    ''' </summary>
    ''' <param name="lpszReturnBuffer">string builder</param>
    ''' <param name="nSize">string builder size value</param>
    ''' <param name="lpFileName">.ini file location</param>
    <DllImport("kernel32.dll")>
    Public Shared Function GetPrivateProfileSectionNames(lpszReturnBuffer As IntPtr, nSize As Integer, lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' This method deletes the specified configuration section in the .ini file.
    ''' </summary>
    ''' <param name="Section">configuration section name</param>
    ''' <param name="NoKey">null value to delete specified section</param>
    ''' <param name="NoSetting">null value to delete specified section</param>
    ''' <param name="FileName">.ini file location</param>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileStringA", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)>
    Public Shared Function DeletePrivateProfileSection(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef Section As String, ByVal NoKey As Integer, ByVal NoSetting As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef FileName As String) As Integer
    End Function


#End Region
    Private Shared localAppDataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Private Shared logFolder As String = localAppDataPath & "\" & "JDExcelerator"

    ''' <summary>
    ''' The program .ini file location string
    ''' </summary>
    Public Shared ReadOnly iniFilePath As String = logFolder & "\" & "settings.ini"

    ''' <summary>
    ''' This method retrieves the specified configuration value from the .ini file.
    ''' </summary>
    ''' <param name="section">configuration section name</param>
    ''' <param name="key">configuration key name</param>
    ''' <param name="defaultValue">default value if entry isn't found</param>
    Public Shared Function GetIniValue(ByVal [section] As String, ByVal [key] As String, Optional ByVal defaultValue As String = "") As String
        Dim retVal As StringBuilder = New StringBuilder(500)
        Dim i As Integer = GetPrivateProfileString([section], [key], defaultValue, retVal, retVal.Capacity, iniFilePath)

        ' Return the string if 'i' is greater than 0 otherwise
        ' return the default value specified.
        If i > 0 Then
            Return retVal.ToString()
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' This method sets the specified configuration value in the .ini file.
    ''' </summary>
    ''' <param name="section">configuration section name</param>
    ''' <param name="key">configuration key name</param>
    ''' <param name="value">configuration value string</param>
    Public Shared Function SetIniValue(ByVal [section] As String, ByVal [key] As String, ByVal value As String) As Long
        Return WritePrivateProfileString([section], [key], value, iniFilePath)
    End Function


    ''' <summary>
    ''' This method checks if the .ini file exists or not
    ''' </summary>
    Public Shared Function iniFileExists() As Boolean
        If File.Exists(iniFilePath) Then
            Return True
        End If
        Return False
    End Function


End Class
