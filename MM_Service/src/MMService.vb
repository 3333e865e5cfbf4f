<Assembly: Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The service "MMService": runs DocumentApprovers at start and then every SLEEP_TIME seconds.
''' </summary>
Public Class MMService
    Inherits ServiceBase
    Private Const UNIT_TO_MILLISECOND As Integer = 1000
    Private Const DEFAULT_SLEEP_TIME As Integer = 1800
    Private Const MIN_SLEEP_TIME As Integer = 1
    Private Const MAX_SLEEP_TIME As Integer = 86400
    Private SleepTime As Integer
    Private Timer As Threading.Timer

    Public Sub New()
        ServiceName = "MMService"
    End Sub

    Shared Sub Main()
        ServiceBase.Run(New MMService)
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        SleepTime = CInt(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\ValriVan\Lanmetec", "SLEEP_TIME", DEFAULT_SLEEP_TIME))
        If SleepTime < MIN_SLEEP_TIME Or SleepTime > MAX_SLEEP_TIME Then SleepTime = DEFAULT_SLEEP_TIME
        Timer = New Threading.Timer(AddressOf Tick, Nothing, 0, Threading.Timeout.Infinite)
    End Sub

    ''' <summary>One run, then the next one SLEEP_TIME seconds after this one ends.</summary>
    Private Sub Tick(ByVal state As Object)
        DocumentApprovers()
        Timer.Change(SleepTime * UNIT_TO_MILLISECOND, Threading.Timeout.Infinite)
    End Sub

    Protected Overrides Sub OnStop()
        Timer.Dispose()
    End Sub
End Class
