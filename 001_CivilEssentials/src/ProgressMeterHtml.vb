Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Public Class ProgressMeterHtml
    Inherits ProgressMeter
    ' Module-level variables to signal that the window is "ready",
    ' Not a huge concern with our current progress window, but...
    Private Shared _ready As Boolean = False

    ''' <summary>
    ''' These flags are shared by all instances. The constructor resets them, so only one meter is
    ''' meaningful at a time.
    ''' </summary>
    Private Shared _cancelled As Boolean = False
    Private _pos As Integer
    'This one calls into Autocad
    <DllImport("AcJsCoreStub.crx", EntryPoint:="acjsInvokeAsync", CharSet:=CharSet.Auto, ExactSpelling:=False, CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function AcjsInvokeAsync(name As String, jsonArgs As String) As Integer
    End Function

    ' This one is called from Javascript
    <JavaScriptCallback("Ready")>
    Public Function ReadyToStart(jsonArgs As String) As String
        _ready = True
        Return "{""retCode"":0}"
    End Function


    <JavaScriptCallback("CanOp")>
    Public Function CancelOperation(jsonArgs As String) As String
        _cancelled = True
        Return "{""retCode"":0}"
    End Function

    Public Sub New()
        _ready = False
        _cancelled = False
        ' progress.html must be deployed in a Classes folder beside the assembly.
        Application.ShowModelessWindow(New Uri(Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\Classes\progress.html"))

        ' Blocks until the page calls Ready, with no timeout. DoEvents keeps messages pumping so
        ' the callback can arrive.
        While Not _ready
            Thread.Sleep(500)
            System.Windows.Forms.Application.DoEvents()
        End While

        _pos = 0
    End Sub

    Public Overrides Sub Start()
        AcjsInvokeAsync("start", "{}")
    End Sub

    Public Overrides Sub Start(displayString As String)
        Start()
        Caption(displayString)
    End Sub

    Public Overrides Sub SetLimit(max As Integer)
        SendProperty("limit", max)
    End Sub

    Public Overrides Sub MeterProgress()
        ' Increase the position by one
        SendProperty("progress", Interlocked.Increment(_pos))
    End Sub

    Public Overrides Sub [Stop]()
        ' Show "Cancelled" in the caption if the user has clicked
        ' the Cancel button; otherwise show "Completed"
        Caption(If(_cancelled, "Cancelled", "Completed"))
        AdditionalInfo(" ")
        ' Keeps the final caption visible for a second before "stop" is sent.
        Thread.Sleep(1000)
        AcjsInvokeAsync("stop", "{}")
    End Sub

    Public Sub Cancel()
        _cancelled = True
    End Sub

    Public ReadOnly Property Cancelled As Boolean
        Get
            Return _cancelled
        End Get
    End Property

    Public Sub Caption(displayString As String)
        SendProperty("caption", displayString)
    End Sub

    Public Sub AdditionalInfo(displayString As String)
        SendProperty("extra", displayString)
    End Sub


    Private Sub SendProperty(name As String, val As Object)
        Dim isstring As Boolean = val.GetType() = GetType(String)
        ' Example: SendProperty("limit", 10) sends {"propName":"limit","propValue":10}. String
        ' values are quoted, with their quotes, backslashes and control characters escaped.
        Dim json As String = "{""propName"":""" & name & """," & """propValue"":" & If(isstring, Newtonsoft.Json.JsonConvert.ToString(CStr(val)), val.ToString()) & "}"
        AcjsInvokeAsync("updval", json)
    End Sub

End Class
