Imports System.IO
Imports Xunit

Public Class CommManagerTests
    <Fact>
    Public Sub PortDiscoveryFindsProlificAdaptersAndBluetoothLinks()
        Dim entities As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("WMI_PNP_ENTITIES", entities)
        Try
            ' Two USB entries, one Bluetooth entry, one entry with no tab and so no Name, and a
            ' host controller; the expected "COM3,COM12" keeps the file's order.
            File.WriteAllLines(entities, {
                "USB\VID_067B&PID_2303\5&1A2B3C4&0&1" & vbTab & "Prolific USB-to-Serial Comm Port (COM3)",
                "USB\VID_067B&PID_2303\5&1A2B3C4&0&2" & vbTab & "Prolific USB-to-Serial Comm Port (COM12)",
                "BTHENUM\{00001101-0000-1000-8000-00805F9B34FB}_LOCALMFG&0000\7&2F1E&0&000000000000_00000000" & vbTab & "Standard Serial over Bluetooth link (COM5)",
                "ROOT\LEGACY_BEEP\0000",
                "PCI\VEN_8086&DEV_1E31&SUBSYS_05351028\3&11583659&0&A0" & vbTab & "USB 3.0 eXtensible Host Controller"})
            Assert.True(GlobalVars.comm.IsPL2303Available())
            Assert.Equal("COM3,COM12", GlobalVars.comm.GetPl2303Ports())
            Assert.Equal("COM5", GlobalVars.comm.GetBluetoothPorts())

            ' An empty file yields no entities, and each query then answers "None".
            File.WriteAllText(entities, "")
            Assert.False(GlobalVars.comm.IsPL2303Available())
            Assert.Equal("None", GlobalVars.comm.GetPl2303Ports())
            Assert.Equal("None", GlobalVars.comm.GetBluetoothPorts())
        Finally
            ' Clearing the setting leaves later tests with no entities at all.
            Environment.SetEnvironmentVariable("WMI_PNP_ENTITIES", Nothing)
            File.Delete(entities)
        End Try
    End Sub
End Class
