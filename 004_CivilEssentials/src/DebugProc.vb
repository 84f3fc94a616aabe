Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Debug logging. A message is written when its level is at or below g_LevelGlobal (0 writes only
''' level 0 messages): to the command line, the debugger output and, when file writing is permitted,
''' the log file (g_FileFullPath, or the drawing's path with the extension .log).
''' </summary>
Public Module DebugProc

    Public g_LevelGlobal As Integer = 0
    Public g_FileWritePermit As Boolean = False
    Public g_FileFullPath As String = ""
    Public g_AppendToFile As Boolean = True
    Public g_ToCommandLine As Boolean = False
    Public g_ToImmediateWindow As Boolean = True
    Public g_Title As String = ""

    Public Sub ddebug(ByVal level As Integer, ByVal message As String)
        ddebug(level, message, Nothing)
    End Sub

    Public Sub ddebug(ByVal level As Integer, ByVal message As String, ByVal ex As System.Exception)
        If level > g_LevelGlobal Then Return
        Dim line As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & If(g_Title = "", "", g_Title & ": ") & message
        If ex IsNot Nothing Then line &= " - " & ex.Message & vbCrLf & ex.StackTrace
        Try
            If g_ToImmediateWindow Then Debug.WriteLine(line)
            If g_ToCommandLine AndAlso Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & line & vbLf)
            End If
            If g_FileWritePermit Then
                Dim path As String = If(g_FileFullPath = "", System.IO.Path.ChangeExtension(solleRen_GetAKeyFromDwgName(), "log"), g_FileFullPath)
                System.IO.File.AppendAllText(path, line & vbCrLf)
            End If
        Catch writeError As System.Exception
            Debug.WriteLine("ddebug: " & writeError.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The key of the active drawing: its full path, as DWGPREFIX and DWGNAME give it.
    ''' </summary>
    Public Function solleRen_GetAKeyFromDwgName() As String
        Return CStr(Core.Application.GetSystemVariable("DWGPREFIX")) & CStr(Core.Application.GetSystemVariable("DWGNAME"))
    End Function

    ''' <summary>
    ''' Sets the debug level, file logging and title without the dialog. A setting changes only when
    ''' its override flag is set or it still holds its default (level 0, no logging, no title).
    ''' </summary>
    Public Sub solleRen_DebugSettingsSilent(ByVal debugLevel As Integer, ByVal logging As Boolean, ByVal title As String,
                                            ByVal titleOverride As Boolean, ByVal loggingOverride As Boolean, ByVal debugOverride As Boolean)
        If debugOverride OrElse g_LevelGlobal = 0 Then g_LevelGlobal = debugLevel
        If loggingOverride OrElse Not g_FileWritePermit Then g_FileWritePermit = logging
        If titleOverride OrElse g_Title = "" Then g_Title = title
    End Sub

End Module
