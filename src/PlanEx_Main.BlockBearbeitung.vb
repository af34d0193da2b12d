' Handles the editor's "new file" menu, the licence-request and machine-code routines, and the
' block mark, copy and flip tool on the track plan. P26_MenueNeu may save unsaved changes, resets
' the plan and reads the new plan's parameters from a dialog. P2701 hashes machine and user
' properties into a string and builds the key CIDSLG, which P2702 applies by XOR; P2703 and P29
' write the results as two-digit hex. P30_BlockEdit is driven by successive clicks and keeps its
' state in shared corner fields, where 255 means not set. P31 to P34 draw, clear and reset those
' marks.
Imports System.Math
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Partial Public Class PlanEx_Main

    'Globale Variable für Menüeinträge

    'Globale Variable für Lizenzdaten

    Public Shared GlSym_Block() As Image
    Public Shared GlSym_Steu(,) As Image                          'Steuergleis-Symbole (0-12, 0-1)
    Public Shared GlSym_WeiStra(,) As Image                       'Weichenstraßen-Symbole (Zoom, 0-24)
    Public Shared BuGrund(,), BuStart(,), BuZiel(,), BuAusschl(,), BuBlau(,) As Image  'Ziffernbalken (Zoom, 0-51)
    Public Shared BuSteuRot(), BuSteuGruen(), BuSteuBlau() As Image                   'Steuerziffern 12 Pixel (0-51)
    ''' <summary>
    ''' Target cell of a block operation, set on the third click in P30_BlockEdit; 255 means no
    ''' target has been chosen yet.
    ''' </summary>
    Public Shared BloZix As Byte, BloZiy As Byte


#Region "Menü0400 : Datei wechseln"

    ''' <summary>
    ''' Starts a new plan; when the current plan has unsaved changes, the user is first asked
    ''' whether to save it.
    ''' </summary>
    Public Shared Sub P26_MenueNeu(ByRef Form1 As Form1_EditMain)

        ' P26_MenueNeu      : PlanEx-Menü "Datei neu"
        ' Parameter         : Form1
        ' Routinen-Aufrufe  : P98_FehlerBehandlungGrundstellen()
        '                   : P99_FehlerBehandlung()
        '                   : P00_GrundstGleisanlage(Form1)
        '                   : P09_KopierSymboleGrundst(Form1)
        '                   : P11_EditBereichGrundst(Form1)
        '                   : P14_DrehSymboleGrundst(Form1)
        '                   : P12_EditBereichFuellen()
        '                   : P51_AnlagenDateiSchreiben()
        '                   : P65_BlockParameterLesen()

        ' Angeforderte Module   : keine

        If KzVeraendert = True Then

            'Fehlermeldung neue Datei bei änderung aufrufen 
            P98_FehlerBehandlungGrundstellen()
            ' The plan name is passed as insert 0 so the message can name the file, and the two
            ' options appear as "Ja" and "Nein".
            Fehl_Art = "F"
            Fehl_Code = "F-C01-P2600"
            Fehl_Inserts(0) = GlAnl_Name
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            P99_FehlerBehandlung()

            'Geänderte Datei ersetzen?
            If Fehl_RetOpt1 = True Then
                P12_EditBereichFuellen(Form1)
                ' The file is always saved under the Anlagen_20 folder below Pfad_PlanEx with
                ' extension .plx, named after GlAnl_Name.
                GlAnl_PfadName = Pfad_PlanEx & "Anlagen_20\" & (GlAnl_Name) + ".plx"
                P51_AnlagenDateiSchreiben(Form1)
            End If

        End If

        ' The edit area, layout and symbol tables are reset whether or not the old plan was saved.
        P11_EditBereichGrundst(Form1)
        P00_GrundstGleisanlage(Form1)
        P09_KopierSymboleGrundst(Form1)
        P14_DrehSymboleGrundst(Form1)

        ' Values are stored in hundredths and divided by 100 for display, e.g. 1250 shows as
        ' "12.5000"; TextBox5 and TextBox7 are overwritten after the dialog.
        Form1.TextBox5.Text = (GlAnl_LaengeObj / 100).ToString("##0.0000")  'Obj.-Länge
        Form1.TextBox7.Text = Format(Vor_GlHoehe / 100, "###0.00")
        Form1.TextBox8.Text = (GlAnl_Stil)

        ' Form2 is modal, so P65 below reads the parameters only after the user closes the dialog.
        Dim Form2 As New Form2_EditNeu
        Form2.ShowDialog()
        Form2.Dispose()
        P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)

        Form1.TextBox1.Text = Format(GlAnl_LaengeBahnst, "###0.000")
        ' Joins distance, angle and radius with slashes, e.g. 4.5, 15 and 360 give "4.5/15.0/360".
        Form1.TextBox2.Text = GlAnl_Abstand.ToString("#0.0") & "/" & GlAnl_Winkel.ToString("#0.0") & "/" & GlAnl_Radius.ToString("###0")
        Form1.TextBox5.Text = Format((GlAnl_LaengeObj / 100), "0.000")
        Form1.TextBox7.Text = Format((GlAnl_GlHoehe / 100), "###0.00")
        Form1.TextBox8.Text = (GlAnl_Stil)

        Form1.GroupBox5.Refresh()
        Form1.GroupBox4.Text = (GlAnl_Name)
        Form1.GroupBox4.Refresh()

    End Sub

#End Region

#Region "Menü 2700: Lizenz beantragen"

#Region "Submenü 2700"

    ''' <summary>
    ''' Builds a machine string from system, drive, user and environment values, builds the key
    ''' CIDSLG and returns the XOR-coded string in CIDA as raw characters, not hex.
    ''' </summary>
    Public Shared Sub P2701_FSCodeErmitteln(ByRef CIDA As String)

        'Parameter : CIDA (Rechnerkennung codiert)
        'Routine   :         P2702_Verschluesseln ( Übergabeparameter : LizKennung (Rechnerkennung hexadezimal)
        '                                                               Rückgabeparameter: CIDH (Rechnerkennung codiert))

        Dim LizKennung As String = ""
        Dim CIDH As String = ""

        ' Each value is reduced to its hash code and appended as hex, so the string's length
        ' varies with the hashes.
        LizKennung += Hex(My.Computer.Info.OSFullName.GetHashCode)
        LizKennung += Hex(My.Computer.Info.OSPlatform.GetHashCode)
        LizKennung += Hex(My.Computer.Info.InstalledUICulture.GetHashCode)
        LizKennung += Hex(My.Computer.Info.OSVersion.GetHashCode)

        ' Uses the total size of the system drive, for example "C:" plus the separator gives
        ' "C:\".
        LizKennung += Hex(My.Computer.FileSystem.GetDriveInfo(Environ("SYSTEMDRIVE") & IO.Path.DirectorySeparatorChar).TotalSize.GetHashCode)

        LizKennung += Hex(My.User.Name.GetHashCode)
        LizKennung += Hex(My.User.CurrentPrincipal.Identity.Name.GetHashCode)
        LizKennung += Hex(My.User.IsAuthenticated.GetHashCode)

        LizKennung += Hex((Environ("SYSTEMROOT") & "").GetHashCode)
        LizKennung += Hex((Environ("NUMBER_OF_PROCESSORS") & "").GetHashCode)
        LizKennung += Hex((Environ("PROCESSOR_ARCHITECTURE") & "").GetHashCode)

        ' The hash of everything gathered so far is appended last, so it depends on all preceding
        ' parts.
        LizKennung += Hex(LizKennung.GetHashCode)

        ' Builds the key from the characters at positions 1, 3, 5, 7, 9 and 11 of CIDSL1 and
        ' CIDSL2, with "PLX" and CIDPgm between them; P2702 and P29_CID read CIDSLG, and in this
        ' code it is built only here.
        CIDSLG = Mid(CIDSL1, 1, 1) + Mid(CIDSL1, 3, 1) + Mid(CIDSL1, 5, 1) + Mid(CIDSL1, 7, 1) + Mid(CIDSL1, 9, 1) + Mid(CIDSL1, 11, 1) + "PLX" + CIDPgm + Mid(CIDSL2, 1, 1) + Mid(CIDSL2, 3, 1) + Mid(CIDSL2, 5, 1) + Mid(CIDSL2, 7, 1) + Mid(CIDSL2, 9, 1) + Mid(CIDSL2, 11, 1)

        ' CIDSLG must be set before this call because P2702 takes its key characters from it.
        P2702_Verschluesseln(LizKennung, CIDH)
        CIDA = CIDH

    End Sub

    ''' <summary>
    ''' XORs each character of q with the next key character of CIDSLG and returns the result in z,
    ''' which always has the same length as q.
    ''' </summary>
    Public Shared Sub P2702_Verschluesseln(ByVal q As String, ByRef z As String)

        Dim b1 As Byte
        Dim b2 As Byte
        Dim CIDzw As Short
        Dim SucheVon As Short
        Dim SucheBis As Short
        Dim Zeiger As Byte

        ' The key position restarts at 1 on each call, so encoding the same text twice gives the
        ' same result.
        Zeiger = 1
        z = ""

        SucheVon = 1
        SucheBis = Len(q)

        ' An empty q skips the loop and leaves z empty.
        For CIDzw = SucheVon To SucheBis
            b1 = Asc(Mid(q, CIDzw, 1))
            b2 = Asc(Mid(CIDSLG, Zeiger, 1))
            b1 = b1 Xor b2
            z = z & (Chr(b1))
            Zeiger = Zeiger + 1
            ' Only the first 21 key characters are used: the 22nd character of q is again combined
            ' with key character 1.
            If Zeiger > 21 Then Zeiger = 1
        Next

    End Sub

    ''' <summary>
    ''' Joins six fields into one '#'-separated hex string: each field except the device letter is
    ''' XOR-coded first, and CIDA is written as hex without further coding.
    ''' </summary>
    Public Shared Sub P2703_MailTextErstellen(ByVal Lizenz As String, ByVal Geraet As Char, ByVal LizKennung As String, ByVal Vorname As String, ByVal FamName As String, ByVal MailAdr As String, ByVal CIDA As String, ByRef MailTxt As String)

        '  Parameter Input  : Lizenz 
        '                   : Geraet ("D" = Desktop, "N" = Noteboook)
        '                   : LizKennung
        '                   : Vorname
        '                   : FamName (Familienname)
        '                   : MailAdr
        '                   : CIDA (Rechnerkennung codiert)

        'Parameter Output : MailTxt (Aneinanderkettung der Teile in der Form: Lizenz2700 (hex) # Geraetekennung # LizenzKennung (hex) # Vorname # FamName # MailAdr
        '                   CID-Codes (hex)
        '
        'Routinen Aufrufe : P2702_Verschluesseln (Übergabeparameter : q = Klartext
        '                                                             z = verschlüsselter Text (Codetext))
        Dim LizenzKlar As String = ""
        Dim LizenzCode As String = ""

        Dim ascii As Byte
        Dim HexWert As String
        Dim SucheVon As Short
        Dim SucheBis As Short

        MailTxt = ""

        ' Only characters 1, 3, 5, 7, 9 and 11 of the licence text are coded; a shorter licence
        ' text gives fewer characters, since Mid returns empty past the end.
        LizenzKlar = Mid(Lizenz, 1, 1) + Mid(Lizenz, 3, 1) + Mid(Lizenz, 5, 1) + Mid(Lizenz, 7, 1) + Mid(Lizenz, 9, 1) + Mid(Lizenz, 11, 1)
        P2702_Verschluesseln(LizenzKlar, LizenzCode)

        ' Each coded character becomes exactly two hex digits, so a reader can split the field
        ' into pairs; a code of 10 gives "A", padded to "0A".
        For SucheVon = 1 To Len(LizenzCode)
            ascii = Asc(Mid(LizenzCode, SucheVon, 1))
            HexWert = Hex(ascii)
            ' A Byte is at most 255, so at most one leading zero is ever needed.
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        MailTxt = MailTxt + "#"
        ' The device letter is not coded, only written as hex, e.g. "D" becomes "44".
        ascii = Asc(Geraet)
        HexWert = Hex(ascii)
        MailTxt = MailTxt + HexWert
        MailTxt = MailTxt + "#"

        ' LizenzCode is reused for each field; P2702 clears it at the start of every call, so
        ' earlier fields do not leak into later ones.
        P2702_Verschluesseln(LizKennung, LizenzCode)

        For SucheVon = 1 To Len(LizenzCode)
            ascii = Asc(Mid(LizenzCode, SucheVon, 1))
            HexWert = Hex(ascii)
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        MailTxt = MailTxt + "#"

        P2702_Verschluesseln(Vorname, LizenzCode)

        For SucheVon = 1 To Len(LizenzCode)
            ascii = Asc(Mid(LizenzCode, SucheVon, 1))
            HexWert = Hex(ascii)
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        MailTxt = MailTxt + "#"

        P2702_Verschluesseln(FamName, LizenzCode)

        For SucheVon = 1 To Len(LizenzCode)
            ascii = Asc(Mid(LizenzCode, SucheVon, 1))
            HexWert = Hex(ascii)
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        MailTxt = MailTxt + "#"

        P2702_Verschluesseln(MailAdr, LizenzCode)

        For SucheVon = 1 To Len(LizenzCode)
            ascii = Asc(Mid(LizenzCode, SucheVon, 1))
            HexWert = Hex(ascii)
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        MailTxt = MailTxt + "#"

        'Der CIDA Code bleibt so

        SucheBis = Len(CIDA)
        ' CIDA is expected as raw characters, as returned by P2701, and is only converted to hex
        ' here.
        For SucheVon = 1 To SucheBis
            ascii = Asc(Mid(CIDA, SucheVon, 1))
            HexWert = Hex(ascii)
            If Len(HexWert) < 2 Then
                HexWert = "0" + HexWert
            End If
            MailTxt = MailTxt + HexWert
        Next

        ' The text also ends with '#', so every field, including the last, is followed by a
        ' separator.
        MailTxt = MailTxt + "#"

    End Sub

#End Region

#End Region

#Region "Menü 2900/2901: CID -Code erzeugen - wird verwendet für Formulare Lizenzscheine in der Formularverwaltung und Lizenzbeantragung"

#Region "Submenü 2900"

    ''' <summary>
    ''' Builds the same machine string as P2701, codes it inline with CIDSLG in the same way as
    ''' P2702, and returns it as hex; it does not rebuild CIDSLG itself.
    ''' </summary>
    Public Shared Sub P29_CID(ByRef CIDA As String)

        'Parameter : CIDA (Rechnerkennung codiert)

        Dim LizKennung As String = ""
        Dim Abstand As Byte = 1

        LizKennung += Hex(My.Computer.Info.OSFullName.GetHashCode)
        LizKennung += Hex(My.Computer.Info.OSPlatform.GetHashCode)
        LizKennung += Hex(My.Computer.Info.InstalledUICulture.GetHashCode)
        LizKennung += Hex(My.Computer.Info.OSVersion.GetHashCode)

        LizKennung += Hex(My.Computer.FileSystem.GetDriveInfo(Environ("SYSTEMDRIVE") & IO.Path.DirectorySeparatorChar).TotalSize.GetHashCode)

        LizKennung += Hex(My.User.Name.GetHashCode)
        LizKennung += Hex(My.User.CurrentPrincipal.Identity.Name.GetHashCode)
        LizKennung += Hex(My.User.IsAuthenticated.GetHashCode)

        LizKennung += Hex((Environ("SYSTEMROOT") & "").GetHashCode)
        LizKennung += Hex((Environ("NUMBER_OF_PROCESSORS") & "").GetHashCode)
        LizKennung += Hex((Environ("PROCESSOR_ARCHITECTURE") & "").GetHashCode)

        ' The final hash covers all parts appended above, as in P2701.
        LizKennung += Hex(LizKennung.GetHashCode)

        'Verschlüsseln (Abstand 1 bis 21 alle Ziffern eines Zeichens) -> Kreis 

        Dim Cnt As Byte
        Dim Zeichen As Byte
        Dim zw As Byte
        Dim CIDY As String = ""
        Dim Len_LizKennung As Short
        Dim i As Short

        Len_LizKennung = Len(LizKennung)
        ' The key index cycles through characters 1 to 21 of CIDSLG, like Zeiger in P2702.
        For i = 1 To Len_LizKennung
            Zeichen = Asc(Mid(LizKennung, i, 1))
            zw = Asc(Mid(CIDSLG, Abstand, 1))
            Zeichen = Zeichen Xor zw
            CIDY = CIDY & Chr(Zeichen)
            Abstand = Abstand + 1
            If Abstand > 21 Then Abstand = 1
        Next i

        Abstand = 1
        CIDA = ""

        ' The hex pass doubles the length: a coded string of 40 characters yields 80 hex digits in
        ' CIDA.
        Len_LizKennung = Len(CIDY)
        For i = 1 To Len_LizKennung
            Cnt = Asc(Mid(CIDY, i, 1))
            ' LizKennung is reused here to hold each hex pair, so the plain machine string is no
            ' longer available after this loop.
            LizKennung = Hex(Cnt)
            If Len(LizKennung) < 2 Then LizKennung = "0" & LizKennung
            CIDA = CIDA & LizKennung
        Next i

    End Sub

#End Region

#End Region


#Region "Menü2100 Objekt editieren, Block kopieren, horizontal und vertikal spiegeln"

    ''' <summary>
    ''' Works as a click-driven state machine: the first call stores one corner, the second the
    ''' opposite corner, and the third the target cell, after which a dialog chooses the operation
    ''' in Block_Funkt.
    ''' </summary>
    Public Shared Sub P30_BlockEdit(ByRef MyForm As Form1_EditMain)

        ' These resets run on every call, including the first two clicks that leave early.
        P04_SymboleAuswahlGrundst(MyForm)
        P09_KopierSymboleGrundst(MyForm)
        P14_DrehSymboleGrundst(MyForm)

        Dim GleisNr As Short
        Dim X1 As Byte, Y1 As Byte

        Dim Symbol As Byte
        Dim Ausrichtung As Byte
        Dim Symbol_Bildextrakt As Byte
        Dim Form6 As Form6
        Dim Graphic As System.Drawing.Graphics     'Declare a Graphics variable
        Dim PixelPosx As Short, PixelPosy As Short

        Dim Symx As Short
        Dim Symy As Short
        Dim Graphic_Zielbild As System.Drawing.Graphics     'Declare a Graphics variable

        Dim QuellxFG As Byte
        Dim QuellyFG As Byte

        ' Ersten Block markieren

        If Not Blockx_Low = 255 Then

        Else
            'Ersten Block setzen und Aktion verlassen

            Blockx_Low = Posx
            Blocky_Low = Posy

            ' Only this cell is marked; the method returns and waits for the second click.
            P31_BlockMarkSetzen(MyForm, Posx, Posy)
            MyForm.PictureBox8.Refresh()

            Exit Sub

        End If

        'Zweiten Block markieren

        If Not Blockx_High = 255 Then
        Else

            'Blockgrenzen korrigieren

            If Posx < Blockx_Low Then
                ' The corners are sorted so that Low is never above High on either axis; clicks at
                ' (7,3) and then (4,9) give columns 4 to 7 and rows 3 to 9.
                Blockx_High = Blockx_Low
                Blockx_Low = Posx
            Else
                Blockx_High = Posx
            End If
            If Posy < Blocky_Low Then
                Blocky_High = Blocky_Low
                Blocky_Low = Posy
            Else
                Blocky_High = Posy
            End If

            P34_BlockGesamtMarkieren(MyForm)

            ' The block's delete and flip icons are enabled only once both corners exist.
            KzLoeschen = True
            'Icons Löschen, Horizontal, vertikal spiegeln aktivieren

            MyForm.Button16.Image = Sym_Loesch_Aktiv
            MyForm.Button19.Image = DrSym_KippHori
            MyForm.Button20.Image = DrSym_KippVert

            ' DrSym_KzAktiviert entries 2 and 3 are set back to False by P32_BlockMarkLoeschen.
            DrSym_KzAktiviert(2) = True
            DrSym_KzAktiviert(3) = True

            MyForm.PictureBox8.Refresh()
            Exit Sub

        End If

        'Zielblockadresse markieren

        If Not (BloZix = 255) Then

            ' A fourth click while a target is already set shows message E-C01-P3002 and changes
            ' nothing.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-C01-P3002"
            P99_FehlerBehandlung()

            Exit Sub

        Else

            'Ziel-Block setzen (für Kopieren und horizontal, vertikal kippen)

            BloZix = Posx
            BloZiy = Posy

            P31_BlockMarkSetzen(MyForm, Posx, Posy)
            MyForm.PictureBox8.Refresh()

        End If

        'Block-Funktion zuweisen

        Form6 = New Form6

        ' The dialog only displays the corners and target; the chosen operation is read afterwards
        ' from Block_Funkt.
        Form6.TextBox1.Text = Blockx_Low.ToString("##0")
        Form6.TextBox2.Text = Blocky_Low.ToString("##0")
        Form6.TextBox3.Text = Blockx_High.ToString("##0")
        Form6.TextBox4.Text = Blocky_High.ToString("##0")
        Form6.TextBox5.Text = BloZix.ToString("##0")
        Form6.TextBox6.Text = BloZiy.ToString("##0")
        Form6.ShowDialog()
        Form6.Dispose()

        'Blockmarken loeschen

        P32_BlockMarkLoeschen(MyForm)

        'Default und Abbrechen Button

        If Block_Funkt = 0 Then
            ' Block_Funkt 0 skips all copying but still reaches the cleanup, which recounts tracks
            ' and sets KzVeraendert.
            GoTo MarkeLoeschen
        End If

        'Zielbereich löschen

        If Block_ZielBerLoeschen Then
            ' The target rectangle BloZielx/BloZiely must already be set when the dialog returns,
            ' because it is read here and for the offsets below.
            For X1 = BloZielx_Low To BloZielx_High
                For Y1 = BloZiely_Low To BloZiely_High
                    Posx = X1
                    Posy = Y1
                    P17_LoeschenPlanQuadrat(MyForm)
                    P19_EditStatistik(MyForm, GlAnl_GleisSymbol(X1, Y1), GlAnl_Ausrichtung(X1, Y1))
                Next
            Next
        End If

        'Linke obere Ecke des Blockes der kopiert/verschoben wird
        'Verschiebung durch Blockabstand anpassen 
        'Auslagerungs-block mit Daten füllen

        Dim DiffBloZ As Short, DiffBloS As Short

        ' The offset moves each cell by the distance between the corners; a source corner of (4,3)
        ' and a target corner of (10,3) give DiffBloZ 6 and DiffBloS 0.
        DiffBloZ = BloZielx_Low - Blockx_Low
        DiffBloS = BloZiely_Low - Blocky_Low

        ' P37 sizes and P38 fills the GlTab tables with the block's cells; entries with symbol 255
        ' are empty and are skipped by both loops.
        P37_AuslagerungsTabelleDimensionieren()
        P38_BlockAuslagern()

        'Gleisbettung aus Auslagerungs-Block kopieren

        For GleisNr = 0 To GlTab_X.Length - 1

            ' The first pass paints the background over every occupied source cell before any
            ' symbol is drawn at the target.
            If Not (GlTab_Symbol(GleisNr) = 255) Then

                Symbol = GlTab_Symbol(GleisNr)
                Ausrichtung = GlTab_Ausrichtung(GleisNr)
                Posx = GlTab_X(GleisNr)
                Posy = GlTab_Y(GleisNr)

                ' Cell coordinates become pixels by multiplying by GrPlanQua, e.g. cell 3 at 20
                ' pixels per cell starts at pixel 60.
                PixelPosx = Posx * GrPlanQua
                PixelPosy = Posy * GrPlanQua

                Graphic = System.Drawing.Graphics.FromImage(MyForm.PictureBox8.Image)
                Graphic.DrawImage(GlSym_Grund(ZoomStufe), PixelPosx, PixelPosy)
                Graphic.Dispose()
            End If

        Next

        'Gleissymbole kopieren

        For GleisNr = 0 To GlTab_X.Length - 1

            If Not (GlTab_Symbol(GleisNr) = 255) Then

                Symbol = GlTab_Symbol(GleisNr)
                Ausrichtung = GlTab_Ausrichtung(GleisNr)

                'Doppelgleise sind bei Symbolnr. 12 im Bild auf zwei Felder gestreckt (16 Felder) 
                'Bild extrahieren

                If Symbol = 12 Then
                    ' Symbol 12 with orientation 1 or 3 uses picture 16, where the double track
                    ' spans two fields.
                    If Ausrichtung = 1 Or Ausrichtung = 3 Then
                        Symbol_Bildextrakt = 16
                    Else
                        Symbol_Bildextrakt = 12
                    End If
                Else
                    Symbol_Bildextrakt = Symbol
                End If

                Graphic_Zielbild = System.Drawing.Graphics.FromImage(GlSym_Temp(ZoomStufe))
                Graphic_Zielbild.DrawImage(GlSym_Bild(ZoomStufe, Symbol_Bildextrakt, 0), 0, 0)
                Graphic_Zielbild.Dispose()

                ' The picture is drawn in orientation Symbol_Ausrichtung, so P03 is called only
                ' when the stored orientation differs. Symbols 14 and up are never turned, as in P08.
                If Symbol < 14 And Not (Ausrichtung = Symbol_Ausrichtung) Then
                    P03_SymbolDrehen(Symbol_Bildextrakt, Symbol_Ausrichtung, Ausrichtung, ZoomStufe)
                End If

                'Symbol in Zielbild an versetzter Position bilden

                Symx = GlTab_X(GleisNr) + DiffBloZ
                ' Posx and Posy are switched to the target cell here, and P19 below reads them.
                Symy = GlTab_Y(GleisNr) + DiffBloS

                Posx = Symx
                Posy = Symy

                'Editstatistik aktualisieren .......

                If Not GlAnl_GleisSymbol(Symx, Symy) = 255 Then
                    ' When the target cell is occupied, its old track count is subtracted before
                    ' it is overwritten.
                    QuellxFG = GlAnl_GleisSymbol(Symx, Symy)
                    QuellyFG = GlAnl_Ausrichtung(Symx, Symy)

                    GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt - GlSym_AnzGlTyp(QuellxFG, QuellyFG)

                End If

                PixelPosx = GrPlanQua * Symx
                PixelPosy = GrPlanQua * Symy

                Graphic = System.Drawing.Graphics.FromImage(MyForm.PictureBox8.Image)
                Graphic.DrawImage(GlSym_Temp(ZoomStufe), PixelPosx, PixelPosy)
                Graphic.Dispose()

                ' The previous contents are kept in Symbol_Alt and Ausrichtung_Alt before the cell
                ' is replaced.
                Symbol_Alt = GlAnl_GleisSymbol(Symx, Symy)
                Ausrichtung_Alt = GlAnl_Ausrichtung(Symx, Symy)

                GlAnl_GleisSymbol(Symx, Symy) = Symbol
                GlAnl_Ausrichtung(Symx, Symy) = Ausrichtung

                ' P19 gets the newly written symbol and orientation of the target cell.
                P19_EditStatistik(MyForm, GlAnl_GleisSymbol(Symx, Symy), GlAnl_Ausrichtung(Symx, Symy))

                ' The check runs only when DiPla_Index is not 0, once for each copied cell.
                If Not (DiPla_Index = 0) Then
                    'Dienstplan-Konflikte prüfen
                    P83_DienstplanKonfliktePruefen()
                End If

                'Gleissymbole kopieren

                If Block_Funkt > 4 Then

                    ' For Block_Funkt above 4, the source cell, which the first pass painted over,
                    ' is drawn and stored again with its symbol, so the source block stays in
                    ' place.
                    Posx = GlTab_X(GleisNr)
                    Posy = GlTab_Y(GleisNr)

                    PixelPosx = Posx * GrPlanQua
                    PixelPosy = Posy * GrPlanQua

                    Graphic = System.Drawing.Graphics.FromImage(MyForm.PictureBox8.Image)
                    Graphic.DrawImage(GlSym_Temp(ZoomStufe), PixelPosx, PixelPosy)
                    Graphic.Dispose()

                    ' Both the source and the target cell now hold the same symbol and
                    ' orientation.
                    Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)
                    Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)

                    GlAnl_GleisSymbol(Posx, Posy) = Symbol
                    GlAnl_Ausrichtung(Posx, Posy) = Ausrichtung

                    'Editstatistik aktualisieren .......

                    GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt + GlSym_AnzGlTyp(Symbol, Ausrichtung)

                End If

                ' Posx and Posy point to the source cell when Block_Funkt is above 4, otherwise to
                ' the target cell.
                P19_EditStatistik(MyForm, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))

                If Not (DiPla_Index = 0) Then
                    'Dienstplan-Konflikte prüfen
                    P83_DienstplanKonfliktePruefen()
                End If

            End If

        Next

        'Quell- und Zielrechtecke ermitteln

        P18_EckpunkteErmitteln(0)

        'Blockgrenzen nur kopieren, ansonsten verändern

        If Block_Funkt = 1 Or Block_Funkt = 5 Then
            GoTo MarkeLoeschen
        Else

            ' For the flip operations the block bounds move to the target rectangle, so P35 and
            ' P36 flip the copied block and not the source.
            Blockx_Low = BloZielx_Low
            Blockx_High = BloZielx_High
            Blocky_Low = BloZiely_Low
            Blocky_High = BloZiely_High
        End If

        'Block Horizontal und vertikal spiegeln

        Select Case Block_Funkt
            ' Values 2 and 6 flip horizontally and 3 and 7 vertically; any other value reaching
            ' here, such as 4 or 8, does both.
            Case 2, 6
                P35_BlockHorizontalSpiegeln(MyForm)
            Case 3, 7
                P36_BlockVertikalSpiegeln(MyForm)
            Case Else
                P35_BlockHorizontalSpiegeln(MyForm)
                P36_BlockVertikalSpiegeln(MyForm)
        End Select

        'Blockmarken loeschen

        P32_BlockMarkLoeschen(MyForm)

MarkeLoeschen:
        ' The track count is rebuilt here, on every path that reaches this label.
        P46_AnzGleiseErmitteln()
        P19_EditStatistik(MyForm, Nothing, Nothing)

        MyForm.Refresh()

        ' All six corner and target fields return to 255, so the next call starts again with the
        ' first corner.
        P33_BlockAdressenLoeschen()

        ' Set on every path that reaches the label, including a cancelled dialog.
        KzVeraendert = True

    End Sub

#Region "P31 - Block - Modus 1 - Erste Position labeln und markieren - Block mit Symbolabsruf - Variable"

    ''' <summary>
    ''' Draws the marked picture (variant 2) of the cell's symbol at the given cell, or GlSym_Block
    ''' for an empty cell, turned to the stored orientation.
    ''' </summary>
    Public Shared Sub P31_BlockMarkSetzen(ByRef MyForm As Form1_EditMain,
                                ByVal P31_Posx As Byte, ByVal P31_Posy As Byte)

        'Markierung an Position P31_Posx / P31_Posy setzen und aktuelles PictureBox - Bild löschen

        Dim Symbol As Byte
        Dim Ausrichtung As Byte
        Dim PixelPosx As Short, PixelPosy As Short
        Dim Graphic As System.Drawing.Graphics
        Dim Symbol_Bildextrakt As Byte
        Dim Graphic_Zielbild As System.Drawing.Graphics

        ' With 20 pixels per cell, cell (3,5) is drawn at pixel (60,100).
        PixelPosx = P31_Posx * GrPlanQua
        PixelPosy = P31_Posy * GrPlanQua

        Symbol = GlAnl_GleisSymbol(P31_Posx, P31_Posy)
        Ausrichtung = GlAnl_Ausrichtung(P31_Posx, P31_Posy)

        'Doppelgleise sind bei Symbolnr. 12 im Bild auf zwei Felder gestreckt (16 Felder)

        If Symbol = 12 Then
            ' Same double-track picture choice as in P30_BlockEdit.
            If Ausrichtung = 1 Or Ausrichtung = 3 Then
                Symbol_Bildextrakt = 16
            Else
                Symbol_Bildextrakt = 12
            End If
        Else
            Symbol_Bildextrakt = Symbol
        End If


        'Bild extrahieren

        Graphic_Zielbild = System.Drawing.Graphics.FromImage(GlSym_Temp(ZoomStufe))

        ' 255 marks an empty cell, which has no symbol picture.
        If Symbol = 255 Then
            'Bildfehlstelle
            Graphic_Zielbild.DrawImage(GlSym_Block(ZoomStufe), 0, 0)
        Else
            Graphic_Zielbild.DrawImage(GlSym_Bild(ZoomStufe, Symbol_Bildextrakt, 2), 0, 0)

            ' Unlike P30_BlockEdit, the picture is turned for every symbol number whose
            ' orientation differs.
            If Not (Ausrichtung = Symbol_Ausrichtung) Then
                P03_SymbolDrehen(Symbol_Bildextrakt, Symbol_Ausrichtung, Ausrichtung, ZoomStufe)
            End If
        End If
        Graphic_Zielbild.Dispose()


        'In Pic- Box Bild setzen

        Graphic = System.Drawing.Graphics.FromImage(MyForm.PictureBox8.Image)
        ' GlSym_Temp is a shared scratch image; it is filled and then drawn before any other
        ' routine uses it again.
        Graphic.DrawImage(GlSym_Temp(ZoomStufe), PixelPosx, PixelPosy)
        Graphic.Dispose()

    End Sub

#End Region

#Region "P32 - Block - Modus 2 - Markierungen loeschen"

    ''' <summary>
    ''' Resets the mark on every cell of the block and of the visible range, and on the target cell.
    ''' </summary>
    Public Shared Sub P32_BlockMarkLoeschen(ByRef MyForm As Form1_EditMain)

        'Block-Markierungen löschen

        'Parameter Input : MyForm
        'Parameter Output: Keine
        'Routine-Aufruf  : P08_QuadMarkAendern()

        Dim PictureBoxX As Byte, PictureBoxY As Byte
        Dim PictureBoxX_Low As Byte, PictureBoxX_High As Byte
        Dim PictureBoxY_Low As Byte, PictureBoxY_High As Byte

        'Ist ein Block markiert?

        If Blockx_Low = 255 Then Exit Sub

        'Eckmarkierungen löschen

        PictureBoxX_Low = Blockx_Low
        ' If only the first corner exists, the range runs from it to the visible high edge.
        If Blockx_High = 255 Then
            PictureBoxX_High = Glx_High
        Else
            PictureBoxX_High = Blockx_High
        End If
        PictureBoxY_Low = Blocky_Low
        If Blocky_High = 255 Then
            PictureBoxY_High = Gly_High
        Else
            PictureBoxY_High = Blocky_High
        End If

        'Die Markierungsschleife umfasst mindestens den sichtbaren Ausschnitt.

        If Glx_Low < PictureBoxX_Low Then PictureBoxX_Low = Glx_Low
        If Glx_High > PictureBoxX_High Then PictureBoxX_High = Glx_High
        If Gly_Low < PictureBoxY_Low Then PictureBoxY_Low = Gly_Low
        If Gly_High > PictureBoxY_High Then PictureBoxY_High = Gly_High

        For PictureBoxX = PictureBoxX_Low To PictureBoxX_High
            For PictureBoxY = PictureBoxY_Low To PictureBoxY_High

                ' Mode 0 passed to P08 removes the mark.
                P08_QuadMarkAendern(MyForm, PictureBoxX, PictureBoxY, 0)

            Next
        Next

        'Zieladresse löschen

        If Not (BloZix = 255) Then
            ' The target may lie outside both ranges, so it is cleared separately.
            P08_QuadMarkAendern(MyForm, BloZix, BloZiy, 0)
        End If

        'Icons kippen und löschen verriegeln

        DrSym_KzAktiviert(2) = False
        ' Entries 2 and 3 are the delete and flip icons enabled when the second corner is set.
        DrSym_KzAktiviert(3) = False

    End Sub

#End Region

#Region "P33 - Block - Modus 3 - Blockchiffren clearen - vorher Symbole aus Array lesen"
    ''' <summary>
    ''' 255 is the "not set" value that P30_BlockEdit and P32_BlockMarkLoeschen check.
    ''' </summary>
    Public Shared Sub P33_BlockAdressenLoeschen()

        Blockx_Low = 255
        Blockx_High = 255
        Blocky_Low = 255
        Blocky_High = 255

        BloZix = 255
        BloZiy = 255

    End Sub


#End Region

#Region "P34 - Block - Modus 4 - Blockmarkierungen setzen"

    ''' <summary>
    ''' Marks every cell of the block with P31, both bounds included.
    ''' </summary>
    Public Shared Sub P34_BlockGesamtMarkieren(ByVal MyForm As Form1_EditMain)

        'Blockmarkierungen auf dem ganzen Block setzen

        Dim X As Byte, Y As Byte

        ' Requires Low not above High on each axis, which the corner sorting in P30_BlockEdit
        ' ensures; otherwise the loop body never runs.
        For X = Blockx_Low To Blockx_High
            For Y = Blocky_Low To Blocky_High
                P31_BlockMarkSetzen(MyForm, X, Y)
            Next Y
        Next X

    End Sub

#End Region

#End Region


End Class
