' Stand-in for System.Management off Windows, where there is no WMI service, with only what
' CommManager calls. It serves Win32_PnPEntity: the entities come from the plain text file that the
' environment setting WMI_PNP_ENTITIES names, one a line, the device ID and the Name separated by a
' tab (an entity with no name gives Nothing for "Name"). No setting means no entities.
Namespace System.Management

    Public Class ManagementObjectSearcher
        Private ReadOnly Query As String

        Public Sub New(queryString As String)
            Query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim found As New ManagementObjectCollection
            Dim file As String = Environment.GetEnvironmentVariable("WMI_PNP_ENTITIES")
            If Query.EndsWith("Win32_PnPEntity", StringComparison.OrdinalIgnoreCase) AndAlso Not String.IsNullOrEmpty(file) Then
                For Each line As String In IO.File.ReadAllLines(file)
                    Dim fields() As String = line.Split(ControlChars.Tab)
                    If fields(0) <> "" Then found.Add(New ManagementObject(fields(0), If(fields.Length > 1 AndAlso fields(1) <> "", fields(1), Nothing)))
                Next
            End If
            Return found
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits Collections.Generic.List(Of ManagementObject)
    End Class

    Public Class ManagementObject
        Public ReadOnly Property Properties As New Collections.Generic.Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(deviceId As String, name As String)
            Properties.Add("DeviceID", New PropertyData(deviceId))
            Properties.Add("Name", New PropertyData(name))
        End Sub

        ''' <summary>The object's WMI path, which holds its device ID.</summary>
        Public Overrides Function ToString() As String
            Return "\\" & Environment.MachineName & "\root\cimv2:Win32_PnPEntity.DeviceID=""" & CStr(Properties("DeviceID").Value).Replace("\", "\\") & """"
        End Function
    End Class

    Public Class PropertyData
        Public ReadOnly Property Value As Object

        Public Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

End Namespace
