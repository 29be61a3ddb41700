Imports System.IO.BACnet
Imports System.Threading
Imports Xunit

' 120_BeldaLin from its start form, against the BACnet device stand-in (stubs/BACnet) on loopback.
Public Class BeldaLinTests

    <Fact>
    Public Sub Browser_sucht_mit_den_Einstellungen()
        Dim ai As New BacnetObjectId(BacnetObjectTypes.OBJECT_ANALOG_INPUT, 1)
        Using geraet As New BacnetDeviceStandIn(1235, "Lueftung", "127.0.0.3")
            geraet.Setzen(ai, "Aussentemperatur", 21.0F)
            geraet.Setzen(New BacnetObjectId(BacnetObjectTypes.OBJECT_BINARY_OUTPUT, 2), "Ventilator", 1UI)
            Dim browser As New BeldaLin.Browser
            browser.Show()
            ' The settings dialog as it opens (its default choices and the Device box), closed with OK.
            browser.Einstellungen.Show()
            ' Ticking Device adds OBJECT_DEVICE to the dialog's defaults, which already hold
            ' analog inputs but not binary outputs.
            CType(browser.Einstellungen.Controls.Find("CB_Obj_Device", True)(0), CheckBox).Checked = True
            CType(browser.Einstellungen.Controls.Find("B_OK", True)(0), Button).PerformClick()
            Assert.Contains(BacnetObjectTypes.OBJECT_ANALOG_INPUT, browser.Einstellungen.Obj_Result)
            Assert.Contains(BacnetObjectTypes.OBJECT_DEVICE, browser.Einstellungen.Obj_Result)
            Assert.DoesNotContain(BacnetObjectTypes.OBJECT_BINARY_OUTPUT, browser.Einstellungen.Obj_Result)
            Try
                browser.Suchen("127.0.0.4")
                For i = 0 To 100
                    If browser.Geraete.ContainsKey(1235) Then Exit For
                    Thread.Sleep(50)
                Next
                Dim g = browser.Geraete(1235)
                Assert.Equal("Lueftung", g.DeviceName)
                Assert.Equal("127.0.0.3:47808", g.Adresse.ToString)
                ' The device holds a binary output, but the settings left that type out, so the
                ' search never lists it.
                Assert.False(g.ObjectDict.ContainsKey(BacnetObjectTypes.OBJECT_BINARY_OUTPUT))
                With g.ObjectDict(BacnetObjectTypes.OBJECT_ANALOG_INPUT)(0)
                    Assert.Equal("Aussentemperatur", .Name)
                    ' The float 21.0 comes back as the text "21".
                    Assert.Equal("21", .Werte(BacnetPropertyIds.PROP_PRESENT_VALUE))
                    Assert.Equal("OBJECT_ANALOG_INPUT:1", .Werte(BacnetPropertyIds.PROP_OBJECT_IDENTIFIER))
                End With
                Assert.Equal(1, g.ObjectCount(CShort(BacnetObjectTypes.OBJECT_ANALOG_INPUT)))
            Finally
                browser.Close()
            End Try
        End Using
        ' Reopened with the list of an earlier OK with All objects ticked, OK keeps every type.
        Using einstellungen As New BeldaLin.frm_Settings
            ' Obj_Result is filled before Show, so the dialog opens on a list that holds every
            ' enum value.
            einstellungen.Obj_Result.AddRange(CType([Enum].GetValues(GetType(BacnetObjectTypes)), BacnetObjectTypes()))
            einstellungen.Show()
            CType(einstellungen.Controls.Find("B_OK", True)(0), Button).PerformClick()
            Assert.Contains(BacnetObjectTypes.OBJECT_COMMAND, einstellungen.Obj_Result)
        End Using
    End Sub

End Class
