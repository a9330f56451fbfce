Imports System.Runtime.InteropServices
''' <summary>
''' Turbo HAMLOG (THW): its window is reached with WM_COPYDATA, its database Hamlog.hdb through
''' its engine Hamlog50.dll.
''' </summary>
Module Hamlog
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        <MarshalAs(UnmanagedType.LPStr)> Public lpData As String
    End Structure

    ' LPStr, not a Declare's usual VBByRefStr, so that vbNullString reaches the API as NULL
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As Integer) As Integer

    Public Declare Function SetDbsShare Lib "Hamlog50.dll" (ByVal mode As Integer) As Integer
    Public Declare Function InitHamlogDLL Lib "Hamlog50.dll" () As Integer
    Public Declare Function DoneHamlogDLL Lib "Hamlog50.dll" () As Integer
    Public Declare Function HamlogOpen Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal FileName As String, ByVal mode As Integer) As Integer
    Public Declare Function HamlogClose Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal mode As Integer) As Integer
    Public Declare Function THWVB_SetBuffer Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal value As String, ByVal field As Integer) As Integer
    Public Declare Function THWVB_GetBuffer Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal buffer As String, ByVal field As Integer) As Integer
    Public Declare Function THW_append Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal fields As Integer, ByVal mode As Integer) As Integer
    Public Declare Function THW_read Lib "Hamlog50.dll" (ByVal Th As Integer, ByVal recno As Integer) As Integer
    Public Declare Function dbf_rcount Lib "Hamlog50.dll" (ByVal Th As Integer) As Integer

    Public Hwnd1 As Integer
    Public Hwnd2 As Integer
    Public cds As COPYDATASTRUCT
    Public cmmd As Integer
    Public cbuff As String
    Public sd As Integer
    Public recno As Integer

    ''' <summary>
    ''' The byte length of s in the ANSI code page, which is what WM_COPYDATA carries.
    ''' </summary>
    Public Function LenB(ByVal s As String) As Integer
        Return System.Text.Encoding.Default.GetByteCount(s)
    End Function

    ''' <summary>
    ''' recno = the number of records in hamlog_hdb_dir. It uses its own handle (1), so a record
    ''' being built on handle 0 is left as it is.
    ''' </summary>
    Public Sub read_hdb_rec()
        HamlogOpen(1, hamlog_hdb_dir, 0)
        recno = dbf_rcount(1)
        HamlogClose(1, 0)
    End Sub
End Module
