' Stand-in for Windows Management Instrumentation (System.Management), for builds off Windows,
' where Mono's ManagementObjectSearcher.Get throws NotImplementedException. It holds only what
' findCOM calls. The serial controllers plugged in on this machine are the device names in the
' environment variable WMI_SERIAL_CONTROLLERS, separated by ";", e.g.
' "MemoryPAT Tester - SyroVia (COM5)"; none when it is unset.

Public Class ManagementObjectSearcher
    Private ReadOnly queryClass As String

    Public Sub New(scope As String, queryString As String)
        queryClass = queryString.Substring(queryString.ToUpperInvariant().IndexOf(" FROM ") + 6).Trim()
    End Sub

    ' Answers the serial controller class with one object a plugged-in port, with a Name
    ' property, and any other class with none.
    Public Function [Get]() As List(Of ManagementObject)
        Dim found As New List(Of ManagementObject)
        If String.Equals(queryClass, "CIM_SerialController", StringComparison.OrdinalIgnoreCase) Then
            Dim names As String = If(Environment.GetEnvironmentVariable("WMI_SERIAL_CONTROLLERS"), "")
            For Each name As String In names.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                found.Add(New ManagementObject(New Dictionary(Of String, Object) From {{"Name", name}}))
            Next
        End If
        Return found
    End Function
End Class

Public Class ManagementObject
    Private ReadOnly properties As Dictionary(Of String, Object)

    Friend Sub New(properties As Dictionary(Of String, Object))
        Me.properties = properties
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return properties(propertyName)
        End Get
    End Property
End Class
