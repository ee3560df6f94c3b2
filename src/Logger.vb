Imports System.Configuration
Imports System.IO


''' <summary>
''' Writes one line per call to a log file named from the date of the write and placed under the
''' logPath app setting.
''' </summary>
Public Class Logger
    Private sNameClass As String
    Private sPathName As String
    Public Sub New(ByVal strNameClass As String)
        Try
            sPathName = ConfigurationManager.AppSettings("logPath")
            sNameClass = strNameClass
        Catch ex As Exception
            Throw New Exception("Error al Iniciailizar Logger")
        End Try

    End Sub

    ' Read at each write, so every line carries the time it is written.
    Private ReadOnly Property sLogFormat() As String
        Get
            Return DateTime.Now.ToShortDateString() + " " + DateTime.Now.ToLongTimeString() + " [" + sNameClass + "] "
        End Get
    End Property

    Private ReadOnly Property sErrorTime() As String
        Get
            ' Joined without padding or separators; read at each write, so a line written past
            ' midnight goes to that day's file.
            Return DateTime.Now.Day.ToString() + DateTime.Now.Month.ToString() + DateTime.Now.Year.ToString()
        End Get
    End Property


    Public Sub ErrorLog(ByVal sErrMsg As String)
        ' logPath is joined directly to the name, so it needs a trailing separator. Append mode
        ' keeps earlier lines.
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub debug(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[DEBUG] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub errors(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[ERROR] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub info(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[INFO] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub


    Public Sub warn(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[WARN] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

    Public Sub fatal(ByVal sErrMsg As String)
        Dim sw As StreamWriter = New StreamWriter(sPathName + sErrorTime + ".log", True)
        sw.WriteLine(sLogFormat + "[FATAL] ==>" + sErrMsg)
        sw.Flush()
        sw.Close()
    End Sub

End Class
