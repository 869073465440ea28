' Reports Prolific USB-to-serial adapters and Bluetooth serial ports by running a WMI query over
' Win32_PnPEntity devices. Each function runs its own query and shares no state, so they can be
' called in any order. The two port functions return names such as "COM3,COM5", or "None" when
' nothing matches.
Imports System.Management

Public Class CommManager
    Public Function IsPL2303Available() As Boolean
        Dim lFound As Boolean

        Dim objMOS As New ManagementObjectSearcher("Select * from Win32_PnPEntity")
        Dim objMOC As ManagementObjectCollection = objMOS.Get
        Dim objMO As ManagementObject

        For Each objMO In objMOC

            ' The match tests the object's string form for the vendor and product ids, not its
            ' Name property.
            If objMO.ToString.Contains("VID_067B&PID_2303") Then
                lFound = True
                Exit For
            Else
                lFound = False
            End If

        Next

        If lFound = True Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Function GetPl2303Ports() As String

        Dim lString As String
        Dim lPort As String = ""
        Dim lPortList As String = ""

        Dim objMOS As New ManagementObjectSearcher("Select * from Win32_PnPEntity")
        Dim objMOC As ManagementObjectCollection = objMOS.Get
        Dim objMO As ManagementObject


        For Each objMO In objMOC

            ' VB string comparison treats Nothing and "" as equal, so devices with a null or empty
            ' Name are skipped.
            If CStr(objMO.Properties.Item("Name").Value) <> Nothing Then
                If CStr(objMO.Properties.Item("Name").Value).Contains("Prolific USB-to-Serial Comm Port") Then
                    lString = Trim(CStr(objMO.Properties.Item("Name").Value))
                    ' The prefix "Prolific USB-to-Serial Comm Port (" is 34 characters and the
                    ' length drops the closing parenthesis, so "Prolific USB-to-Serial Comm Port
                    ' (COM3)" (39 characters) gives Mid(s, 35, 4) = "COM3".
                    lPort = Mid(lString, 35, Len(lString) - 35)
                    lPortList = lPortList + lPort + ","
                End If
            End If

        Next

        ' A list of 3 characters or fewer, including the empty list, is reported as "None".
        If Len(lPortList) > 3 Then

            ' Drops the trailing comma added after the last port.
            lPortList = Mid(lPortList, 1, Len(lPortList) - 1)
        Else
            lPortList = "None"
        End If

        Return lPortList


    End Function

    Public Function GetBluetoothPorts() As String

        Dim lString As String
        Dim lPort As String = ""
        Dim lPortList As String = ""

        Dim objMOS As New ManagementObjectSearcher("Select * from Win32_PnPEntity")
        Dim objMOC As ManagementObjectCollection = objMOS.Get
        Dim objMO As ManagementObject


        For Each objMO In objMOC

            If CStr(objMO.Properties.Item("Name").Value) <> Nothing Then
                If CStr(objMO.Properties.Item("Name").Value).Contains("Standard Serial over Bluetooth link") Or CStr(objMO.Properties.Item("Name").Value).Contains("Bluetooth Communications Port") Then
                    lString = Trim(CStr(objMO.Properties.Item("Name").Value))
                    Dim lOpen As Integer = InStr(lString, "(")
                    ' Takes the text between the first "(" and the last character, so "Standard
                    ' Serial over Bluetooth link (COM5)" has "(" at 37 and gives Mid(s, 38, 4) =
                    ' "COM5".
                    lPort = Mid(lString, lOpen + 1, Len(lString) - lOpen - 1)
                    lPortList = lPortList + lPort + ","
                End If
            End If

        Next

        If Len(lPortList) > 3 Then

            lPortList = Mid(lPortList, 1, Len(lPortList) - 1)
        Else
            lPortList = "None"
        End If

        Return lPortList


    End Function

End Class
