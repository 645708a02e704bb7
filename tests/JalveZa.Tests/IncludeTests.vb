Imports JalveZa

''' <summary>The content of the generated include and its companion files per option.</summary>
Public Class IncludeTests

    ''' <summary>
    ''' Each test sets its options on this form inside the delegate it hands to Erstelle.
    ''' </summary>
    Private Shared Function Optionen() As J_frmADwin
        Return main.frmADwin
    End Function

    <Fact>
    Public Sub FesteBoxen_ZweiJeNachrichtUndTransmitMitBox()
        Dim m As List(Of String) = Nothing
        ' Fixed boxes take two per message: an odd box to transmit and an even box to receive. The
        ' third ID (the 29-bit one) gets frame format 1. With Fahrzeug's three messages, reading
        ' ends at box 6, and no messages are shown.
        Dim inc = Erstelle(Fahrzeug, Sub() Optionen().J_rtbMessageboxFest.Checked = True, m)
        Dim text = File.ReadAllText(inc)
        Assert.Contains("SUB Init_Motor_MotorStatus(module,can_no)", text)
        Assert.Contains("P2_EN_TRANSMIT(module,can_no,1,256,0)", text)
        Assert.Contains("P2_EN_RECEIVE(module,can_no,2,256,0)", text)
        Assert.Contains("P2_EN_TRANSMIT(module,can_no,3,419361278,1)", text)
        Assert.Contains("P2_TRANSMIT(module,can_no,1)", text)
        Assert.Contains("ret = P2_Read_Msg(module,can_no,6)", text)
        Assert.Empty(m)
    End Sub

    <Fact>
    Public Sub FesteBoxen_MehrAls15_BrichtAb()
        ' Eight messages at two boxes each need 16 boxes, more than the 15 the test name allows.
        ' Generation stops with a message, writes no include and leaves no progress form open.
        Dim dbc As String = "BU_: A" & vbLf
        For i As Integer = 1 To 8
            dbc &= "BO_ " & i & " M" & i & ": 8 A" & vbLf & " SG_ S" & i & " : 0|8@1+ (1,0) [0|255] """" A" & vbLf
        Next
        Dim m As List(Of String) = Nothing
        Dim inc = Erstelle(dbc, Sub() Optionen().J_rtbMessageboxFest.Checked = True, m)
        Assert.Contains(m, Function(t) t.Contains("many messages for fix allocation"))
        Assert.False(File.Exists(inc))
        Run(Sub() Assert.Empty(Application.OpenForms.OfType(Of formProgressBar)))
    End Sub

    <Fact>
    Public Sub FesterKanal_SetztModulUndKanalInDieAufrufe()
        Dim m As List(Of String) = Nothing
        ' With a fixed channel, module 3 and channel 2 go into every call as literals. The subs
        ' take the box number as their parameter instead of module and channel.
        Dim inc = Erstelle(Fahrzeug, Sub()
                                         Optionen().J_rdbcan_noFixed.Checked = True
                                         Optionen().J_nmbModuladresse.IntegerWert = 3
                                         Optionen().J_nmbKanalnummer.IntegerWert = 2
                                     End Sub, m)
        Dim text = File.ReadAllText(inc)
        Assert.Contains("SUB Send_Motor_MotorStatus(send_msgbox)", text)
        Assert.Contains("P2_EN_TRANSMIT(3,2,send_msgbox,256,0)", text)
        Assert.Contains("P2_TRANSMIT(3,2,send_msgbox)", text)
        Assert.Contains("P2_Read_Msg(3,2,receive_msgbox)", text)
    End Sub

    <Fact>
    Public Sub DatenGlobal_InDemGewaehltenDataFeld()
        Dim m As List(Of String) = Nothing
        ' With global data, all signal values live in the chosen DATA_5 array. Each message's
        ' block starts at a #DEFINE'd index, and its elements are addressed as that name plus an
        ' offset.
        Dim inc = Erstelle(Fahrzeug, Sub()
                                         Optionen().J_ChbDatenglobal.Checked = True
                                         Optionen().J_nmbSpeicherData.IntegerWert = 5
                                     End Sub, m)
        Dim text = File.ReadAllText(inc)
        Assert.Contains("DIM DATA_5[36] AS LONG", text)
        Assert.Contains("DATA_5[Anzeige_Anzeige_Licht + 9] = 2", text)
        Assert.Contains("#DEFINE Anzeige_Anzeige_Licht 24", text)
    End Sub

    <Fact>
    Public Sub Dynamisch_Mischung11Und29Bit_WirdAbgelehnt()
        Dim m As List(Of String) = Nothing
        ' Fahrzeug mixes 11-bit IDs with the 29-bit 2566844926, which dynamic boxes refuse without
        ' writing a file.
        Dim inc = Erstelle(Fahrzeug, Sub() Optionen().J_rtnMessageboxDynamisch.Checked = True, m)
        Assert.Contains(m, Function(t) t.Contains("not possible to mix 11 bit and 29 bit"))
        Assert.False(File.Exists(inc))
    End Sub

    <Fact>
    Public Sub Dynamisch_SchreibtVerwaltungsprozessUndProjekt()
        Dim m As List(Of String) = Nothing
        ' Replacing the 29-bit ID with 768 leaves only 11-bit IDs. Dynamic mode then writes the
        ' include plus out_msgadmin.bas (process 1, which includes the include and copies
        ' messages), out_work.bas (process 2) and the project out.abp, which lists the files
        ' relative to the folder.
        Dim inc = Erstelle(Fahrzeug.Replace("2566844926", "768"), Sub() Optionen().J_rtnMessageboxDynamisch.Checked = True, m)
        Dim d As String = Path.GetDirectoryName(inc)
        Assert.Empty(m)
        Assert.Contains("SUB TRANSMIT_DYN(module,can_no,id)", File.ReadAllText(inc))
        Assert.Contains("TRANSMIT_DYN(module,can_no,256)", File.ReadAllText(inc))
        Dim admin As String = File.ReadAllText(Path.Combine(d, "out_msgadmin.bas"))
        Assert.Contains("#INCLUDE " & inc, admin)
        Assert.Contains("Copy_Messages(module,can_no)", admin)
        Assert.Contains("' Process_Number = 1", admin)
        Dim projekt() As String = File.ReadAllLines(Path.Combine(d, "out.abp"))
        Assert.Contains("""" & ".\out.inc"" 0 44 0 1 -1 -1 -1 -1 0 0 785 412", projekt)
        Assert.Contains("""" & ".\out_work.bas"" 0 44 2 3 -1 -1 -1 -1 -4 -30 1492 678", projekt)
        Assert.Contains("' Process_Number = 2", File.ReadAllText(Path.Combine(d, "out_work.bas")))
    End Sub

    <Fact>
    Public Sub Simulink_LeseUndSchreibdateienJeNachricht()
        Dim m As List(Of String) = Nothing
        ' Here Erstelle's result is used as the output folder. Files go into JalveZa_Fahrzeug: a
        ' "|"-separated message list and a Read_ and Write_ file per message, but no out.inc. The
        ' leading byte order mark is trimmed before comparing.
        Dim d = Erstelle(Fahrzeug, Sub() Optionen().J_CmbADwinSystem.SelectedItem = "Simulink", m, True)
        Dim z As String = Path.Combine(d, "JalveZa_Fahrzeug")
        Assert.Equal("Motor_MotorStatus (ID 256)|Getriebe_GetriebeInfo (ID 419361278)|Anzeige_Anzeige_Licht (ID 512)", File.ReadAllText(Path.Combine(z, "JalveZaMessageList.txt")).TrimStart(ChrW(&HFEFF)))
        Assert.StartsWith("function [Drehzahl,Temperatur,Last] = Read_Motor_MotorStatus(CANMessage)", File.ReadAllText(Path.Combine(z, "Read_Motor_MotorStatus.txt")).TrimStart(ChrW(&HFEFF)))
        Assert.True(File.Exists(Path.Combine(z, "Write_Anzeige_Anzeige_Licht.txt")))
        Assert.False(File.Exists(Path.Combine(d, "out.inc")))
    End Sub

    <Fact>
    Public Sub Simulink_AbbruchImOrdnerdialog_SchreibtNichts()
        Dim frm As J_frmMain = Haupt()
        Dim d As String = Ordner()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        Run(Sub()
                frm.mnuAlleAktivieren.PerformClick()
                Optionen().J_CmbADwinSystem.SelectedItem = "Simulink"
                frm.J_lblSimulinkPfadMerker.Text = d
            End Sub)
        ' An empty answer cancels the folder dialog, and nothing may be written into the folder.
        MitAntwort(Sub() frm.mnuErstellen.PerformClick(), "")
        Assert.Empty(Directory.GetFileSystemEntries(d))
    End Sub

    <Fact>
    Public Sub VorzeichenbehafteteSignale_PruefenNurDasVorzeichenbit()
        Dim m As List(Of String) = Nothing
        ' Default options. The sign test must mask ret with buffer1 and then compare, so only the
        ' sign bit decides; the form without parentheses must not appear.
        Dim text = File.ReadAllText(Erstelle(Fahrzeug, Sub() Return, m))
        Assert.Contains("IF ((ret AND buffer1) = buffer1) THEN", text)
        Assert.DoesNotContain("IF (ret AND buffer1 = buffer1) THEN", text)
    End Sub

    <Fact>
    Public Sub Onlinemodus_MitUebergebenenBoxen_SendetMitId()
        Dim frm As J_frmMain = Haupt()
        Dim d As String = Ordner()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        MitAntwort(Sub()
                       frm.mnuAlleAktivieren.PerformClick()
                       ' The second argument True is the online mode named in the test. The
                       ' generated Intern.INC sends by ID through TRANSMIT_DYN and has no
                       ' Read_Msg(module,can_no) call.
                       frm.Quellcode_erstellen(Path.Combine(d, "Intern.INC"), True, False)
                   End Sub)
        Dim text = File.ReadAllText(Path.Combine(d, "Intern.INC"))
        Assert.Contains("TRANSMIT_DYN(module,can_no,256)", text)
        Assert.DoesNotContain("Read_Msg(module,can_no)", text)
    End Sub

    <Fact>
    Public Sub OhneUnit_GleicheNachrichtennamen_WerdenGemeldet()
        ' Both units send a message called Status. Once the unit is left out of the names, the
        ' functions would clash, so generation stops with a message and writes no file.
        Dim dbc As String = "BU_: A B" & vbLf & "BO_ 1 Status: 1 A" & vbLf & " SG_ X : 0|8@1+ (1,0) [0|255] """" B" & vbLf &
                            "BO_ 2 Status: 1 B" & vbLf & " SG_ X : 0|8@1+ (1,0) [0|255] """" A" & vbLf
        Dim m As List(Of String) = Nothing
        Dim inc = Erstelle(dbc, Sub() Optionen().J_chbOhneUnit.Checked = True, m)
        Assert.Contains(m, Function(t) t.Contains("functions with the same name"))
        Assert.False(File.Exists(inc))
    End Sub

End Class
