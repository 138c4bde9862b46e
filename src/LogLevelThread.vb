Imports System.Threading
Public Class LogLevelThread
    ''' <summary>
    ''' Latest values polled from the PSCM object. They are shared by all instances and written
    ''' atomically by ThreadProc.
    ''' </summary>
    Public Shared LogLevel As Integer
    Public Shared LogCtrl As Integer
    Private logThread As Threading.Thread
    Private bLog As Boolean
    Private pscmObj As PSCMWebClientClass
    Public Sub New(ByVal PSCMobj As PSCMWebClientClass)
        logThread = New Thread(AddressOf Me.ThreadProc)
        bLog = False
        Me.pscmObj = PSCMobj
    End Sub

    Public Sub StartThread()
        ' The flag is set before Start so that the loop in ThreadProc runs.
        bLog = True
        logThread.Start()
    End Sub

    Public Sub StopThread()
        bLog = False
        logThread.Abort()
    End Sub

    ''' <summary>
    ''' Polls the log level and control every 10 seconds until bLog is cleared or the thread is
    ''' aborted.
    ''' </summary>
    Public Sub ThreadProc()
        While bLog
            Dim iLevel As Integer
            Dim iCtrl As Integer
            iLevel = pscmObj.GetLogLevel
            iCtrl = pscmObj.GetLogControl
            System.Threading.Interlocked.Exchange(LogLevel, iLevel)
            System.Threading.Interlocked.Exchange(LogCtrl, iCtrl)
            System.Threading.Thread.Sleep(10000)
        End While
    End Sub

End Class
