' Stand-in for WMI's device list (System.Management), which these machines lack; Mono's own throws
' NotImplementedException. Only what CGlobal.SetCOMPort calls. The Plug and Play devices it reports
' are the names in the setting WGR_DEVICES (separated by ";"); none when it is unset.
Namespace System.Management

    Public Class ManagementObjectSearcher
        Public Sub New(ByVal query As String)
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim devices As New ManagementObjectCollection
            For Each name As String In If(Environment.GetEnvironmentVariable("WGR_DEVICES"), "").Split(";"c)
                If name.Trim() <> "" Then devices.Add(New ManagementObject With {.Name = name.Trim()})
            Next
            Return devices
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits List(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Friend Name As String

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Return If(propertyName = "Name", Name, Nothing)
            End Get
        End Property
    End Class
End Namespace
