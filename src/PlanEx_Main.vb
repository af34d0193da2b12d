Option Strict On
Option Explicit On

Partial Public Class PlanEx_Main
    ''' <summary>
    ''' Every member here is Shared, so there is one copy for the whole application that all forms
    ''' use. Nothing here sets a starting value, so until assigned, numbers are 0, Booleans False,
    ''' Chars ChrW(0), and Strings, Images and arrays Nothing. No locking is used, so read and write
    ''' them on the UI thread. Values persist between uses, so a group set up for one operation
    ''' keeps its old values until each field is overwritten.
    ''' </summary>
    Public Shared KzWunschForm As Byte          'Formularnummer aus anderen Modulen starten
    Public Shared KzEditForm As Boolean         'Kennzeichen Editformular aktiv
    Public Shared KzDienstForm As Boolean       'Kennzeichen Dienstplanformular aktiv
    Public Shared KzExportForm As Boolean       'Kennzeichen Exportformular aktiv
    Public Shared KzAutoForm As Boolean         'Kennzeichen Automatikformular aktiv
    Public Shared KzGeneralStop As Boolean      'Programmlauf abbrechen
    Public Shared KzGruDaAend As Boolean        'Grunddaten der Anlage geändert
    Public Shared KzSignalStopp As Boolean      'Signal-Stopp (Parameter SigStopp)
    Public Shared Pgm_Version As String         'Programmversion (Zeichen 4-6 Programm, 13-15 Versionsnummer)
    Public Shared Anlage_Version As String      'Versionssatz der Anlage: 1-26 Pgm, 28 Phase, 31 Datum, 42 Zeit, 51/54/57/60 Zähler
    Public Shared CIDTX As String               'verschlüsselter Aktivierungstext
    ''' <summary>
    ''' Under Option Strict On an Integer result must be narrowed with CByte before it is stored.
    ''' CByte throws OverflowException outside 0 to 255, so a step computed as 255 + 1 fails instead
    ''' of wrapping.
    ''' </summary>
    Public Shared ZoomStufe As Byte             'Zoomfaktor fr Anzeige Bild
    Public Shared ZoomStufeNeu As Byte          'Neuer Zoom-Faktor
    ''' <summary>
    ''' Image is IDisposable. An image still shown on a control must not be disposed, and an image
    ''' replaced here keeps its GDI resources until it is disposed or collected.
    ''' </summary>
    Public Shared Sym_ZoomPlus_Aktiv As Image   'Symbol fr  Zoom - Plus
    Public Shared Sym_ZoomPlus_Deakt As Image   'Symbol fr  Zoom - Plus
    Public Shared Sym_ZoomMinus_Aktiv As Image  'Symbol fr  Zoom - Minus
    Public Shared Sym_ZoomMinus_Deakt As Image  'Symbol fr  Zoom - Minus
    Public Shared Sym_Loesch_Aktiv As Image     'Symbol der Aktiven Schaltflche zum Lschen (Rot)
    Public Shared Sym_Loesch_Deakt As Image     'Symbol der gedrckten Schaltflche zum Lschen
    Public Shared Sym_StaZiLoesch_Aktiv As Image     'Symbol der Aktiven Schaltflche zum Lschen Start / Ziel (Magenta)
    Public Shared Sym_StaZiLoesch_Deakt As Image     'Symbol der gedrckten Schaltflche zum Lschen Start / Ziel
    Public Shared Sym_DieZeiAend_Aktiv As Image  'Symbol der Aktiven Schaltflche zum Verschieben oder Lschen
    Public Shared Sym_DieZeiAend_Deakt As Image  'Symbol der gedrckten Schaltflche zum Verschieben oder Lschen
    Public Shared Sym_Ausricht_Aktiv As Image     'Symbol der Aktiven Schaltflche Ausrichten
    Public Shared Sym_Ausricht_Deakt As Image     'Symbol der gedrckten Schaltflche Ausrichten
    Public Shared Sym_Zug_Aktiv As Image       'Symbol der Aktiven Schaltflche Fhrt Zug
    Public Shared Sym_Zug_Deakt As Image       'Symbol der gedrckten Schaltflche Fhrt Zug
    Public Shared Sym_Funkt_Export As Image    'Symbol fr die Schaltflche Export aktivieren
    Public Shared Sym_Funkt_Automatik As Image  'Symbol fr die Schaltflche Automtiken
    Public Shared Sym_DiZeile_Move_Aktiv As Image     'Symbol der Aktiven Schaltflche Zukunfts-Zeilen
    Public Shared Sym_DiZeile_Move_Inakt As Image     'Symbol der Inaktiven Schaltflche Zukunfts-Zeilen
    Public Shared Sym_DiPlan_Analyse_Aktiv As Image     'Symbol der Aktiven Schaltflche fr die Analyse
    Public Shared Sym_DiPlan_Analyse_Inakt As Image     'Symbol der Inaktiven Schaltflche fr die Analyse
    Public Shared KzAnzeigeKonflikte As Boolean         'Kennzeichen das Konflikte angezeigt werden (true/false)    
    Public Shared KzStandardMerkmale As Boolean         'Kennzeichen das Standardmerkmale angehakt sind (true/false)
    Public Shared KzPlanExOrdner As Boolean             'Kennzeichen ob der PlanEx-Patch offen ist
    Public Shared KzPassWeichenSchalten As Boolean      'unabh. Freigabe zum Schalten von Durchfahr-Weichen
    Public Shared KzDiPlaLoeschen As Boolean            'Kennzeichen gedrckt um Zielber zu lschen 
    Public Shared KzLaternenVerstecken As Boolean       'Im Schattenbahnhof werden die Laternen versteckt.
    Public Shared Block_Funkt As Byte                   'Bestimmt welche die Art des Blockes ist : Tauschgleis, Kopplungsgleis, Gefllenderung, ...
    Public Shared Block_Ueberschneidung As Boolean      'Wird als Kennzeichen gesetzt, wenn der Block 2x angezeigt wird
    Public Shared Block_ZielBerLoeschen As Boolean      'Wird als Kennzeichen gesetzt, wenn man ein Block fr einen Zielber greifen mchte
    Public Shared GrundFarbe As Color                   'Grundfarbe aus dem AnlagenMenu
    ''' <summary>
    ''' Only 0, 1 to 5, 6 and 99 are named codes, so code that branches on this field needs a
    ''' default branch for every other value.
    ''' </summary>
    Public Shared GrundFarbeNr As Byte                  'Merkmal wird im Form.GlAnl_Farbe() gesetzt 0=weiss, 1-5= Auswahl, schwarz=6, 99 = eigene Farbe
    Public Shared KonstRaster As Boolean                'Kennzeichen ob Keinst- 1  oder 01xx - Gleise (True =Konstrukteur)
    Public Shared RasterFarbe As Color                  'Rasterfarbe aus dem AnlagenMenu
    ''' <summary>
    ''' Short limits each side of the picture to 32767 pixels.
    ''' </summary>
    Public Shared BildBreite As Short                   'Anlagen-Bildbreite in Pixel
    Public Shared BildHöhe As Short                     'Anlagen-Bildhhe in Pixel
    ''' <summary>
    ''' For example, a picture 2000 pixels wide in a visible area of 1200 gives 800. Short is
    ''' signed, so the difference turns negative when the picture is smaller than the visible area.
    ''' </summary>
    Public Shared DiffBreite As Short                   'Anlagen-Bildbreite - sichtbar in Pixel
    Public Shared DiffHöhe As Short                     'Anlagen-Bildhhe - sichtbar in Pixel
    Public Shared GleisStile() As String                'Merkmal in welchem Stil die Gleise-Bilder gezeichnet wurden Gleisstile.xml
    Public Shared GleisStileId() As String              'Merkmal die Gleise-Bilder eindeutig  Gleisstile.xml
    ''' <summary>
    ''' This count is stored apart from GleisStile() and GleisStileId(), so it has to be updated
    ''' whenever those arrays are refilled. A loop bounded by the count throws
    ''' IndexOutOfRangeException if either array is shorter.
    ''' </summary>
    Public Shared GleisStileAnz As Short                'Wert der anzeigt aus wie vielen Stilen die Gleisbilder gewählt werden können.
    Public Shared Signale() As String                   'Input fabrikat, Code und Alias 1-9
    ''' <summary>
    ''' The same rule applies to Signale(): the count and the array length are kept apart.
    ''' </summary>
    Public Shared SignaleAnz As Short                   'Wert der anzeigt aus wie vielen Stilen die Signalbilder gewählt werden können.
    Public Shared Sounds() As String                   'Sounds aus Sounds.xml
    ''' <summary>
    ''' The same rule applies to Sounds(): the count and the array length are kept apart.
    ''' </summary>
    Public Shared SoundsAnz As Short                    'Anzhal der Sounds-Echtzeiteffekte
    Public Shared AnzBl As Byte                         'Für die Funktion Fahr-Str. verwendete Bereiche(Blöcke)
    Public Shared FahrStrAkt_L As Image                 'Aktiver Start bzw. Ziel-Link-Block
    Public Shared FahrStrAkt_M As Image                 'Aktiver Start -bzw. Ziel-Mitte-Block
    Public Shared FahrStrAkt_R As Image                 'Aktiver Start -bzw. Ziel-Rechts-Block
    Public Shared FahrStrIna_L As Image                 'Inaktiver (hellgrauer) Start -bzw. Ziel-Link-Block
    Public Shared FahrStrIna_M As Image                 'Inaktiver (hellgrauer) Start -bzw. Ziel-Mitte-Block
    Public Shared FahrStrIna_R As Image                 'Inaktiver (hellgrauer) Start -bzw. Ziel-Rechts-Block
    Public Shared FahrStrAus_L As Image                 'Inaktiver (wei) Einzel- bzw. Rechts-Block
    Public Shared FahrStrAus_M As Image                 'Inaktiver (wei) Rechts-Block
    Public Shared FahrStrAus_R As Image                 'Inaktiver (wei) Rechts-Block
    Public Shared ZielKonfliktAnzeigeAktiv As Image     'Symbol um die Zielkonflikte Anzeigen zu lassen aktiv (gelb)
    Public Shared ZielKonfliktAnzeigeInaktiv As Image   'Symbol um die Zielkonflikte Anzeigen zu lassen inaktiv (grau)
    Public Shared ZielKonfliktAnzeigeAnzLoe As Image    'Symbol zeigt an das Zielkonfliktanzeige geaendert wurde aber noch nicht angewedet ist.
    Public Shared ZielKnotenAnzeigeAktiv As Image      'Symbol um Zu erkennen das die Auflsung der Planelemente eine ZielKnoten ist aktiv (gelb).
    Public Shared ZielKnotenAnzeigeInaktiv As Image    'Symbol um Zu erkennen das die Auflsung der Planelemente eine ZielKnoten ist inaktiv (grau).
    Public Shared ZielKnotenAnzeigeAnzLoe As Image     'Symbol zeigt an das ZielKnoten geaendert wurde aber noch nicht angewedet ist.
    Public Shared WeichenAnzeigeAktiv As Image         'Symbol zeigt das alle Weichen Anzeigen denen neue Plane elemente mit Planung zugewiesen werden sollen.
    Public Shared WeichenAnzeigeInaktiv As Image       'Symbol zeigt das alle Weichen ausgeblendet sind, keine Planung mglich.
    Public Shared WeichenAnzeigeLoeschen As Image      'Symbol zeigt die Weichen durch die Planungen geloescht werden wuerden.
    ''' <summary>
    ''' This is a Char, so it holds one character. Under Option Strict any arithmetic on it needs an
    ''' explicit conversion.
    ''' </summary>
    Public Shared AnzSKDetails As Char                  'Anzahl Streckenkoppler einer Hauptstrecke in der Bahnhofs-Zielauswahl
    Public Shared BauAuspraegung As Byte                'Merker welche Art von Strecke gesucht ist = eindeutige Gleis-Bereichsauswahl    
    Public Shared TempGleisId As String                 'temporre Gleis-Identifizierung aus  der Gleisbilder.xml     
    Public Shared TempStrGlId As String                 'temporr gesuchte Gleis-id fr Strecken-Fahrt aus Gleisbilder.xml
    Public Shared SteuStrId As String                   'Richtung Strecke in Richtung Betriebsmittel (fr Bahnsteig- oder Streckenzug)
    Public Shared WendeStrId As String                  'Wendegleis fr Zug = Start und Enstrecke (Ziel-Strecke ist Start-Strecke)
    Public Shared TempWendeStrId As String              'temporres Wendegleis fr Zug (Test ob vorhanden)
    Public Shared KzPrio As Boolean                     'Kennzeichen ob Richtung festgehalten werden soll
    Public Shared TempStartGleisSymbol As Byte          'Symbol vom Start-Gleis
    ''' <summary>
    ''' The suffixes E, A, KoE, KoA and Unsi recur in four separate groups of fields, with no array
    ''' behind them. A new suffix means a new field in every group.
    ''' </summary>
    Public Shared SigNameV_E As String
    Public Shared SigNameV_A As String
    Public Shared SigNameV_KoE As String
    Public Shared SigNameV_KoA As String
    Public Shared SigNameV_Unsi As String
    Public Shared SigIndV_E As Short
    Public Shared SigIndV_A As Short
    Public Shared SigIndV_KoE As Short
    Public Shared SigIndV_KoA As Short
    Public Shared SigIndV_Unsi As Short
    Public Shared SigIndA_E As Short
    Public Shared SigIndA_A As Short
    Public Shared SigIndA_KoE As Short
    Public Shared SigIndA_KoA As Short
    Public Shared SigIndA_Unsi As Short
    Public Shared SigName_E As String
    Public Shared SigName_A As String
    Public Shared SigName_KoE As String
    Public Shared SigName_KoA As String
    Public Shared SigName_Unsi As String
    ''' <summary>
    ''' These three settings and Vor_WendeVerz, Vor_AnmeldeVerz and Vor_SignalFreigVerz are all
    ''' Short, so values copy between them without conversion.
    ''' </summary>
    Public Shared WendeVerzAuswahl As Short             'eingestellte Wendezeit 
    Public Shared AnmeldeVerzAuswahl As Short           'eingestellte Anmeldezeit
    Public Shared SignalFreigVerz As Short              'eingestellte Signal-Freigabezeit
    ''' <summary>
    ''' The Vor_ fields have the same types as their GlAnl_ counterparts (GlHoehe Short, Winkel,
    ''' Abstand and Radius Single, Oberleitung Boolean), so copying between them needs no
    ''' conversion.
    ''' </summary>
    Public Shared Vor_GleisId As Short                  'Gleis-Identifizierung fr PlanEx (voheriges Gleis)
    Public Shared Vor_GleisId_X As Short                'Nr. des Streckengleises bei Mehrfachnutzung (Gleis - Lager, Doppeleinfahrt, ...)
    Public Shared Vor_GlHoehe As Short                  'Temporre Gleishhe des vorherigen (alten) Gleises
    Public Shared Vor_Oberleitg As Boolean              'Temporres Oberleitungs-Kennzeichen des vorherigen Gleises
    Public Shared Vor_Winkel As Single                  'Temporrer Winkel des vorherigen Gleises
    Public Shared Vor_Abstand As Single                 'Temporrer Gleisabstand des vorherigen Gleises
    Public Shared Vor_Radius As Single                  'Temporrer Radius des vorherigen Gleises
    Public Shared Vor_LgBahnst As Short                 'Temporre Gleislnge des vorherigen Bahnhofs-Gleises
    Public Shared Vor_WendeVerz As Short                'Wendezeitverzgerung des vorherigen Gleises S88-2
    Public Shared Vor_AnmeldeVerz As Short              'Anmeldeverzgerung des vorherigen Gleises S88-1
    Public Shared Vor_SignalFreigVerz As Short          'Zeitverzgerung der Signal-Freigabe des vorherigen Gleises
    Public Shared Vor_MaxLaenge As Byte                 'Neue maximale Anzahl Gleise fr Lnge in X-Richtung
    Public Shared Vor_MaxBreite As Byte                 'Neue maximale Anzahl Gleise fr Breite in Y-Richtung
    Public Shared Vor_Bauausprae As Byte                'temporre Art der Auspraegung
    Public Shared DezTrenn As Char                      'Tausender-Trennzeichen deutsch "Punkt", internat. "Komma" 
    Public Shared KzSymbolFehler As Boolean             'Kennzeichen vorerst steht aufgrund Port-Austausch kein Symbol zur Verfgung (true/false)
    Public Shared GBS_Verfuegbar As Boolean             'Gleisbildstellwerk ist in der Anlage vorhanden ist
    Public Shared GBS_Gewuenscht As Boolean             'Eingabesperre fr Gleisbildstellwerk-Funktion, noch kein GBS vorhanden
    Public Shared GBS_AnzZeilen As Byte                 'Anzahl der Zeilen fr Gleisbildstellwerk-Funktion
    Public Shared KzRel1X_Anlage As Boolean             'Kennzeichen einer Willkrlichen Relationszahl in der Anlage
    Public Shared Symbol_Alt As Byte                    'Originale Symbolnummer
    Public Shared Ausrichtung_Alt As Byte               'Originale Ausrichtung
    Public Shared KzDiPlaZeilenGeloescht As Boolean
    Public Shared KonfliktZeile As Byte                 'Konfliktzeile für die Anzeige der Weichen bei überschneidung fahrstraßen 
    Public Shared ExportErfolgt As Boolean              'Ist der Export erfolgt wenn immer die DiPla gelöscht wurde ?
    Public Shared BS1_DKW_Laterne As Boolean            'Wurde der DKW oder Bahnsteig KZ in der Laterne gesetzt .
    Public Shared SigFuncBock As Boolean                'Kennzeichen ob ich durchgehend eine Signal- oder Bockfunktion habe.
    ''' <summary>
    ''' Once set by a cancel, this flag stays True until it is reset, so an export started later
    ''' would see the old cancel request.
    ''' </summary>
    Public Shared KzExportAbbruch As Boolean            'Abbruch des Exports button der Progressbar
    ''' <summary>
    ''' In each pair the east-west code is the west-east code plus 100, for example 51 and 151, or
    ''' 12 and 112.
    ''' </summary>
    Public Shared SigRicht51_WestOst As Image           'Bild ob der Signal-Richtung West-Ost  51
    Public Shared SigRicht51_OstWest As Image           'Bild ob der Signal-Richtung Ost-West  151
    Public Shared SigRicht35_WestOst As Image           'Bild ob der Signal-Richtung West-Ost  35
    Public Shared SigRicht35_OstWest As Image           'Bild ob der Signal-Richtung Ost-West  135
    Public Shared SigRicht17_WestOst As Image           'Bild ob der Signal-Richtung West-Ost  17
    Public Shared SigRicht17_OstWest As Image           'Bild ob der Signal-Richtung Ost-West  117
    Public Shared SigRicht12_WestOst As Image           'Bild ob der Signal-Richtung West-Ost  12
    Public Shared SigRicht12_OstWest As Image           'Bild ob der Signal-Richtung Ost-West  112
    ''' <summary>
    ''' The same plus-100 pairing holds for the Bock images, for example 35 and 135.
    ''' </summary>
    Public Shared BockRicht51_WestOst As Image           'Bild ob der Bock-Richtung West-Ost  51
    Public Shared BockRicht51_OstWest As Image           'Bild ob der Bock-Richtung Ost-West  151
    Public Shared BockRicht35_WestOst As Image           'Bild ob der Bock-Richtung West-Ost  35
    Public Shared BockRicht35_OstWest As Image           'Bild ob der Bock-Richtung Ost-West  135
    Public Shared BockRicht17_WestOst As Image           'Bild ob der Bock-Richtung West-Ost  17
    Public Shared BockRicht17_OstWest As Image           'Bild ob der Bock-Richtung Ost-West  117
    Public Shared BockRicht12_WestOst As Image           'Bild ob der Bock-Richtung West-Ost  12
    Public Shared BockRicht12_OstWest As Image           'Bild ob der Bock-Richtung Ost-West  112
    Public Shared Pfeil_links_Aktiv As Image            'Symbol fr Pfeil nach links akiv
    Public Shared Pfeil_links_Deakt As Image            'Symbol fr Pfeil nach links inaktiv
    Public Shared Pfeil_rechts_Aktiv As Image           'Symbol fr Pfeil nach rechts aktiv
    Public Shared Pfeil_rechts_Deakt As Image           'Symbol fr Pfeil nach rechts inaktiv
    Public Shared Pfeil_oben_Aktiv As Image             'Symbol fr Pfeil nach oben akiv
    Public Shared Pfeil_oben_Deakt As Image             'Symbol fr Pfeil nach oben akiv
    Public Shared Pfeil_unten_Aktiv As Image            'Symbol fr Pfeil nach unten akiv
    Public Shared Pfeil_unten_Deakt As Image            'Symbol fr Pfeil nach unten inaktiv
    ''' <summary>
    ''' Math.Sin and Math.Cos take radians. For example, 90 degrees is 90 * Math.PI / 180, about
    ''' 1.5708, which gives Sin 1 and Cos about 6E-17 rather than exactly 0.
    ''' </summary>
    Public Shared Winkel_BogenMass As Double            'Bogenweite im Bogenmass
    ''' <summary>
    ''' Cos and Sin sit in their own fields, so they go stale when Winkel_BogenMass changes until
    ''' they are recomputed.
    ''' </summary>
    Public Shared Winkel_Cos As Double                  'Cos-Wert eines Winkels
    Public Shared Winkel_Sin As Double                  'Sin-Wert eines Winkels
    Public Shared AnzSteuerGleise As Integer            '(Nur Anzeige wird für den Konstrukteur angezeigt) 
    Public Shared AdrSchaltAuto As Short                'Merker ob die Schaltung von einem Automatik oder von der Handsteuerung kommt Adr. = Automatik
    Public Shared CIDP As String                        '= Client-Id aus der pPort.xml
    ''' <summary>
    ''' This starts as False, so any check made before it is set treats the port as unavailable.
    ''' </summary>
    Public Shared CIDOK As Boolean                      'Freigabekennzeichen  Wenn False dann Port nicht verfgbar. 
    Public Shared CIDSL1 As String                      'Servic-Login Name 1 
    Public Shared CIDSL2 As String                      'Servic-Login Name 2
    Public Shared CIDSLG As String                      'Service-Login global
    Public Shared CIDArt As Char                        'Port-Art   PO = 3.Gen oder L0 = Legacy-Port
    Public Shared CIDPgm As String                      'CI_Progamm,      L0= Digitrains, P0= PlanEx, T0= Toolbox(ab V3.2.0), 
    Public Shared CIDTxt As String                      'CI_Progamm-Text, L0= Digitrains, P0= PlanEx, T0= Toolbox(ab V3.2.0), 
    ''' <summary>
    ''' These arrays have no size and stay Nothing until ReDim, so indexing them earlier throws
    ''' NullReferenceException. GlTab_X and GlTab_Y are Byte, so coordinates above 255 cannot be
    ''' stored.
    ''' </summary>
    Public Shared GlTab_X() As Byte
    Public Shared GlTab_Y() As Byte
    Public Shared GlTab_Symbol() As Byte
    Public Shared GlTab_Ausrichtung() As Byte
    Public Shared DrSym_Grund As Image
    Public Shared DrSym_KippHori As Image
    Public Shared DrSym_KippVert As Image
    Public Shared GlAnl_EEPAnlage As String
    Public Shared GlAnl_Name As String
    Public Shared GlAnl_Stil As String
    Public Shared GlAnl_StilId As String
    Public Shared GlAnl_Oberleitung As Boolean          'Oberleitung vorhanden true/false
    Public Shared GlAnl_GlHoehe As Short                'Gleishhe in Pixel
    Public Shared GlAnl_Abstand As Single               'Gleisabstand in mm(1.5,3,4.5,6,7.5,9,10.5,12)
    ''' <summary>
    ''' Single carries about seven significant digits, and 359.9995 already uses all of them.
    ''' Compare angles with a tolerance rather than with =.
    ''' </summary>
    Public Shared GlAnl_Winkel As Single                'Winkel in Grad,  bis 359.9995
    Public Shared GlAnl_Radius As Single                'Radius in Grad,  bis 359.9995
    ''' <summary>
    ''' Decimal keeps lengths exact in base ten, so 0.1 + 0.2 is exactly 0.3 here, unlike with
    ''' Single or Double.
    ''' </summary>
    Public Shared GlAnl_LaengeObj As Decimal            'GleisLnge in m  Lnge für Gleise-Div. Sym. sichtbarer Teil.
    Public Shared GlAnl_LaengeBahnst As Short           'Lnge des Bahnhof-Gleises sichtbarer und Unsichtbarer Teil der Bahnsteig-Lnge fr SZ-Bahnsteige
    Public Shared GlAnl_LaengeMax As Decimal            'Maximale Gleislnge als Gefllewert
    Public Shared GlAnl_LaengeWarnKz As Boolean         'Kennzeichen Warnung soll ausgegeben werden wenn grer Maximale Gleislnge als Gefllewert
    Public Shared GlAnl_LaengeWarnung As Decimal        'Warnwert der angezeigt werden soll als Grenzwert
    Public Shared GlAnl_BreiteMax As Decimal            'Maximale Gleisbreite in m als Gefllewert
    Public Shared GlAnl_BreiteWarnKz As Boolean         'Kennzeichen Warnung soll ausgegeben werden wenn grer Maximale Gleisbreite als Gefllewert
    Public Shared GlAnl_BreiteWarnung As Decimal        'Warnwert der angezeigt werden soll als Grenzwert
    Public Shared GlAnl_GBS_DiPlaAnalogie As Boolean    'Kennzeichen ob Dispo-Ziele Textbox oder als Text aus der GBS angezeigt wird 
    Public Shared GlAnl_AnzBahnst_XAchse As Byte        'Anzahl Bahnstei in x-Richtung fr Prfung Gleisbildstellwerk-Funktion (konstrukteurm)
    Public Shared GlAnl_PfadName As String              'Pfadangabe zum Inhaltsverzeichnis der Anlage
    Public Shared BloZielx_Low As Byte                  'Ziel-Bahnhof Gleisnummer in X-Richtung
    Public Shared BloZielx_High As Byte                 'Ziel-Bahnhof Gleisnummer in X-Richtung
    Public Shared BloZiely_Low As Byte                  'Ziel-Bahnhof Gleisnummer in Y-Richtung 
    Public Shared BloZiely_High As Byte                 'Ziel-Bahnhof Gleisnummer in Y-Richtung 
    Public Shared Pfad_PlanEx As String                 'Pfad PlanEx
    Public Shared Pfad_EEP As String                    'Pfad des EEP-Programms
    Public Shared Pfad_PDF As String                    'Pfad fr die PDF-Dateien
    Public Shared Pfad_DarkTr As String                 'Pfad von DarkTraffic
    Public Shared Pfad_Shop As String                   'Pfad des Symbole-Shops
    Public Shared Pfad_FM As String                     'herausgesuchter Pfad des aktuellen Anlagen-Titels
    Public Shared EigColor As String                    'eigene Farbe
    ''' <summary>
    ''' Comparisons on Char are case-sensitive, so "z"c does not match "Z"c. The default ChrW(0)
    ''' matches none of Z, S or V.
    ''' </summary>
    Public Shared BSAufl As Char                        'Kennzeichen welche Bahnstei-Gleise fr das Gleisbildstellwerk angezeigt werden sollen ("Z"=Ziel oder "S"=Start oder "V"=alle Bahnste)
    Public Shared StaZi_VerlVon_X As Byte               'x-Wert von der Gleisbereichsauswahl (Bahnhofsgleise0
    Public Shared StaZi_VerlVon_Y As Byte               'y-Wert von der Gleisbereichsauswahl (Bahnhofsgleise0
    Public Shared GlNrAnlage As Short                   'Gleis-Nr. der Anlage ( + anklicken).
    Public Shared GlNrBlock As Short                    'Gleis-Nr. des Blockes (fr Tauschgleis, Kopplungsgleis, Gefllenderung oder....)  
    Public Shared DiPla_Index As Byte                   'index DiPla
    Public Shared DiPla_IndexZielGl As Byte             'Gleisanzahl beim Ziel neue Planung aufgestellt.
    Public Shared DiPla_StartZiel_OK As Boolean         'Start- und Zielmerkmal vorhanden : true = ok, false = fehlt
    Public Shared AnzStrassen_SKM As Short              '= Summe der vorhandenen Strassen bei der Anwahl der S88-Merkmale        
    ''' <summary>
    ''' Unfilled elements of a Char array hold ChrW(0), which matches no switch-position letter.
    ''' </summary>
    Public Shared WeichenGrundSt_SKM() As Char          'Grundstellung der Weichen aus Feld WeiTab()
    Public Shared AnzSX_Aktuell As Byte                 '0-Tab Bild, 1- Tab Signal, 2- Tab Symbol, 3-Gleisbild
    Public Shared AnzSY_Aktuell As Byte                 '0-Tab Bild, 1- Tab Signal, 2- Tab Symbol, 3-Gleisbild
    Public Shared Tak_Index As Short                    'Index fr die Sound-Takte einer Anlage
    Public Shared Tak_Dimension As Short                'obere Grenze aller Tak_-Tabellen
    Public Shared Tak_ZielTyp() As Char
    Public Shared Tak_Typ() As Char
    Public Shared Tak_ZielNr() As Short
    Public Shared Tak_ZielAdresse() As Short
    Public Shared Tak_EEPKontaktZiel() As Integer
    Public Shared Tak_EEPKeyId() As Short
    Public Shared Tak_KontaktAdresseTyp() As Char
    Public Shared Tak_KontaktAdresse() As Short
    Public Shared Tak_AdrInGleis() As Single
    Public Shared Tak_Richtung() As Byte
    Public Shared Tak_Funktion() As Char
    Public Shared Tak_AnfangOderEnde() As Char
    Public Shared Tak_Verzoegerung() As Short
    Public Shared Tak_Umkehr() As Boolean
    Public Shared Tak_Filter() As String
    Public Shared Tak_Route() As String
    Public Shared Tak_Signal() As String
    Public Shared Tak_SigHalt() As Byte
    Public Shared Tak_SigFahrt() As Byte
    Public Shared Tak_BedSchaltNr() As Short
    Public Shared Tak_BedValue() As Byte
    Public Shared ZugTab() As String                    'Zugnamen der EEP-Anlage
    Public Shared ZugDim As Short                       'obere Grenze ZugTab
    Public Shared ZugInd As Short                       'Wechselgespeichert Zug Index Anlage, Block
    ' INFOS
    Public Shared Ges_Laenge_Gerade As Double           '- = Summe der geraden Gleise- und Abzweigslnge f
    Public Shared Ges_Laenge_Diagol As Double           '- = Summe der diagonal verlaufenden Gleisen inkl. Weichen (bei S88-Strecke P/PE angezeigt)
    Public Shared Bogen_Laenge As Double                'Bogenlnge nur innerhalb der Gleisellipse, ohne Weichen oder Gefll, wird Programm aufgerechnet (bei S88-Strecke P/PE angezeigt)
    ''' <summary>
    ''' For radius r and angle θ the chord is 2 · r · sin(θ / 2). For example, radius 100 and 60
    ''' degrees give a chord of 100, while the arc r · θ (θ in radians) is about 104.72.
    ''' </summary>
    Public Shared Sehnen_Laenge As Double               'Sehnenlnge wird durch Radius und Winkelmasse ermittelt
    Public Shared Weichen_Laenge_Diag As Double         'Diagonale Lng der Weichen (bei S88-Strecke P/PE angezeigt) - das Weichengleis zhlt zur diagonalen Lnge
    Public Shared Weichen_Lng_Gerade_Lang As Double    'Lange gerade Lnge der Weichen (Laenge_Gerade * AnzGl_Gerade)
    Public Shared Weichen_Lng_Gerade_Kurz As Double    'Kurze gerade Lnge der Weichen (Laenge_Gerade * AnzGl_Gerade)
    ''' <summary>
    ''' The mean is a total divided by a track count. With Double a count of 0 gives NaN or Infinity
    ''' instead of an exception, and that value spreads into every later sum, so check the count
    ''' first.
    ''' </summary>
    Public Shared Mittel_Laenge_Gerade As Double       'Mittlere Lnge gerades Gleis, Weiche und Abzweig = Bogen- und Sehnenlnge gesamt-Abzweig insgesamt geteilt durch Anzahl Gleisen
    Public Shared Mittel_Laenge_Diagol As Double       'Mittlere Lnge diagonales Gleis, Weiche und Abzweig = Bogen- und Sehnenlnge gesamt-Abzweig insgesamt geteilt durch Anzahl Gleisen  
    Public Shared Hoehe_Diff As Double                 'Hhendifferenz auf der Strecke in DiaSymPro , Bahnsteige, Bahnhof, Bahnsteig-Lnge

    '______________________________________________________________________ 
    '============ Fehler-Meldungen ===============================
    Public Shared Fehl_Code As String                            'Fehler-Nummer (x = Ausrufezeichen)
    ''' <summary>
    ''' The Fehl_ fields keep their values between messages. Set every field before showing the next
    ''' message, or texts and button flags from the previous one reappear. The RetOpt flags also
    ''' stay set, so clear them before showing a message whose answer is read.
    ''' </summary>
    Public Shared Fehl_Art As Char                               'N= nur Ok-Button, W= Warnung, F= Fehler
    Public Shared Fehl_Detail As Boolean                         'True wenn ein Detail-Copybutton vorhanden ist
    Public Shared Fehl_KzOpt1 As Boolean                         'KzOpt1 (False= nicht da, True= Button wird angeboten)  
    Public Shared Fehl_TextOpt1 As String                        'Button-Text 1
    Public Shared Fehl_KzOpt2 As Boolean                         'KzOpt2 (False= nicht da, True= Button wird angeboten)
    Public Shared Fehl_TextOpt2 As String                        'Button-Text 2
    Public Shared Fehl_KzOpt3 As Boolean                         'KzOpt3 (False= nicht da, True= Button wird angeboten)
    Public Shared Fehl_TextOpt3 As String                        'Button-Text 3
    Public Shared Fehl_RetOpt1 As Boolean                        'Returnwert Button 1
    Public Shared Fehl_RetOpt2 As Boolean                        'Returnwert Button 2
    Public Shared Fehl_RetOpt3 As Boolean                        'Returnwert Button 3

    ''=== Tabelle mit allen Knoten inkl. Steuergleisen
    Public Shared Kno_AnzProKnoten() As Byte                     'max 30 Zieleintrge mit jeweils 32 Gleisen (0 = Ziel ist frei)
    Public Shared Kno_LoeQA_PosX() As Byte                       'X-Koordinate Lschquadrat A + C oben
    Public Shared Kno_LoeQA_PosY() As Byte                       'y-Koordinate Lschquadrat A + B links
    Public Shared Kno_LoeQB_PosX() As Byte                       'X-Koordinate Lschquadrat B + D unten
    Public Shared Kno_LoeQB_PosY() As Byte                       'y-Koordinate Lschquadrat C + D rechts
    Public Shared Kno_LoeQC_PosX() As Byte                       'X-Koordinate Lschquadrat A + C oben
    Public Shared Kno_LoeQC_PosY() As Byte                       'y-Koordinate Lschquadrat A + B links
    Public Shared Kno_LoeQD_PosX() As Byte                       'X-Koordinate Lschquadrat B + D unten
    Public Shared Kno_LoeQD_PosY() As Byte                       'y-Koordinate Lschquadrat C + D rechts
    Public Shared Kno_KzFrei() As Boolean                        'Kennzeichen ob Zieleintrag aktuell ist frei= True
    Public Shared Kno_Sarea() As String                          'KnotenDef: Schlüssel (6 Zeichen)
    Public Shared Kno_Q() As String                              'KnotenDef: Quelle (3 Zeichen)
    Public Shared Kno_Z() As String                              'KnotenDef: Ziel
    Public Shared Kno_GART() As String                           'KnotenDef: Gleisart (4 Zeichen)
    Public Shared Kno_SymAQ() As String                          'KnotenDef: Symbol/Ausrichtung (4 Zeichen)
    Public Shared Kno_QAFu(), Kno_QBFu(), Kno_QCFu(), Kno_QDFu() As Char
    Public Shared Kno_QALs(), Kno_QBLs(), Kno_QCLs(), Kno_QDLs() As Char
    Public Shared KnotenAnzGes As Short
    Public Shared Pas_Ind As Short
    Public Shared Pas_Dim As Short

    ''=== Tabelle mit allen Weichen Eintrgen
    Public Shared Wei_AnzProWeiche() As Byte                     'Anzahl Weichen (max. = 64)
    Public Shared Wei_FahrSchema() As String                     'Fahr-Schema  P/M
    Public Shared Wei_Symbol() As Byte                           'Symbol der jeweiligen Weiche 
    Public Shared Wei_Ausrichtung() As Byte                      'Ausrichtung der Weiche richtung vom Verzweigungspunkt 0= Strecke Gerade oder 2= Strecke um 45 zur Geraden
    Public Shared Wei_PosX() As Byte                             'Position der Weiche in X aus SymTabAnl()
    Public Shared Wei_PosY() As Byte                             'Position der Weiche in Y aus SymTabAnl()
    ''' <summary>
    ''' The letters G, A, P, M and D are compared as case-sensitive Char values. An unfilled element
    ''' holds ChrW(0) and matches none of them.
    ''' </summary>
    Public Shared Wei_Status() As Char                           'Plus- oder Minus-Weiche G = gerade, A = abzweigend, P = plus, M = minus, D = Dreh-Weiche
    Public Shared Wei_KzFrei() As Boolean                        'Kennzeichen ob Weichen-Eintrag aktuell frei ist

    ''=== Tabelle mit allen Passagiere-Zielen der Plan-Ex-S88-Strecke und Bahnhof (inkl. Schattenbahnhof)
    Public Shared Pas_AnzProPassZie() As Byte                    '= max. 30 Zieleintrge mit 32 Bahnsteig-Inhalten (0 = Ziel ist frei)

    ''=== Verbindungen zwischen Weichen und Steuergleis
    Public Shared WeiRef_SchaZiNr() As Short                    '= Steuergleisnummer in der die Weiche liegt
    ''' <summary>
    ''' These reference coordinates are Short, while Wei_PosX and Wei_PosY are Byte. Byte to Short
    ''' widens implicitly, but the reverse needs CByte and throws above 255.
    ''' </summary>
    Public Shared WeiRef_SchaZiGl_X() As Short                   '= Steuergleiskoordinate in X-Richtung in sich immer gleichbleibender SchaZi-Span (wird als Referenz beim Export gebraucht)
    Public Shared WeiRef_SchaZiGl_Y() As Short                   '= Steuergleiskoordinate in Y-Richtung in sich immer gleichbleibender SchaZi-Span (wird als Referenz beim Export gebraucht)
    Public Shared KnoRef_SchaZiNr() As Short                     '= Steuergleisnummer in der der Knoten liegt
    Public Shared KnoRef_SchaZiGl_X() As Short                   '= Steuergleiskoordinate in X-Richtung in sich immer gleichbleibender SchaZi-Span (wird als Referenz beim Export gebraucht)
    Public Shared KnoRef_SchaZiGl_Y() As Short                   '= Steuergleiskoordinate in Y-Richtung in sich immer gleichbleibender SchaZi-Span (wird als Referenz beim Export gebraucht)

    ''=== GBS - Gleisbildstellwerk ===
    Public Shared GBSSym_Nr(,) As String                         'Easy Symbol Nr.(alle) 0..3
    Public Shared GBSSym_Name(,) As String                       'Easy Symbol Name (alle Arten)
    Public Shared GBSSym_Typ(,) As String                        'Typ (alle)
    Public Shared GBSSym_GGA(,) As Byte                          'Gleis Gerade Normalausfhrung (alle)
    Public Shared GBSSym_GWF(,) As Byte                          'Gleis Weiche Fahrstrasse (Start/Ziel)
    Public Shared GBSSym_GWA(,) As Byte                          'Gleis Weiche Anfahrtstrasse (Start/Ziel)
    Public Shared GBSSym_GWX(,) As Byte                          'Gleis Weiche Richtung kreuzen (alle)
    Public Shared GBSSym_GKG(,) As Byte                          'Gleis Kehre Gerade (alle)
    Public Shared GBSSym_GKD(,) As Byte                          'Gleis Kehre Diagonal (alle)
    Public Shared GBSSym_GKAG(,) As Byte                         'Gleis Kreuzung Aussen Gerade (alle)
    Public Shared GBSSym_GKGA(,) As Byte                         'Gleis Kreuzung Gerade Aussen (alle)
    Public Shared GBSSym_GDO(,) As Byte                          'Gleis Dreieck oben (alle)
    Public Shared GBSSym_GDU(,) As Byte                          'Gleis Dreieck unten (alle)
    Public Shared GBSSym_RGA(,) As Byte                          'Reflex Gleis Gerade Aktiv (alle)
    Public Shared GBSSym_RWF(,) As Byte                          'Reflex Gleis Weiche Fahrstrasse (Start/Ziel)
    Public Shared GBSSym_RWA(,) As Byte                          'Reflex Gleis Weiche Anfahrtstrasse (Start/Ziel)
    Public Shared GBSSym_RWX(,) As Byte                          'Reflex Gleis Weiche Kreuzung (alle)
    Public Shared GBSSym_RKG(,) As Byte                          'Reflex Kehre Gerade aktiv (alle)
    Public Shared GBSSym_RKD(,) As Byte                          'Reflex Kehre Diagonal aktiv (alle)
    Public Shared GBSSym_RKAG(,) As Byte                         'Reflex Gleis Kreuzung Aussen Gerade aktiv (alle)
    Public Shared GBSSym_RKGA(,) As Byte                         'Reflex Gleis Kreuzung Gerade Aussen aktiv (alle)
    Public Shared GBSSym_RDO(,) As Byte                          'Reflex Gleis Dreieck oben (alle)
    Public Shared GBSSym_RDU(,) As Byte                          'Reflex Gleis Dreieick unten (alle)
    Public Shared GBS_GleisNr() As Short                         'GBS Gleisnummer fortlaufend ab der Grundsymbol z.B. = 100.  
    ''' <summary>
    ''' One field carries two scales: 15, 30 and 48 for the position within a sequence, and 0 or 1
    ''' for left or right on start and destination tracks. The kind of track must be known before a
    ''' value is read.
    ''' </summary>
    Public Shared GBS_PosInGleis() As Single                     'GBS Position in der jeweiligen Gleis-Sequenz  15= Anfang, 30= Mittel, 48 = Ende, bei Start-/Ziel-Gleisen 0 = links, 1 = rechts
    Public Shared GBS_Name() As String                           'Name der aktuellen Bibliothek
    Public Shared GBS_Typ() As String                            'Filter Typ optionales symbol
    Public Shared GBS_SigNr() As Short                           'Signal-Gleis-Nr. der jeweiligen Start-Zielanzeige
    Public Shared GBS_DiePlaAnalogie As Boolean                  'GBS: Dienstplan-Analogie
    Public Shared GBS_GleisID As Short                           'GBS: Gleisstil-Id
    Public Shared GBS_GleisID_Ausw() As Short                    'GBS: wählbare Gleisstil-Ids (0-4)
    Public Shared GBS_Hoehe As Short                             'GBS: Höhe in cm
    Public Shared GBS_SynchronZeit As Byte                       'GBS: Synchronisationszeit
    Public Shared GBS_WeiStra_Ind, GBS_WeiStra_Dim As Short      'GBS-Weichenstraßen
    Public Shared GBS_WeiStra_Start(), GBS_WeiStra_Ziel() As Byte
    Public Shared GBS_WeiStra_Richt() As Char
    Public Shared GBS_WeiStra_ErstStep() As Short
    Public Shared GBS_WeiStra_AnmWeich_X(), GBS_WeiStra_AnmWeich_Y() As Short
    Public Shared GBS_WeiStep_Ind, GBS_WeiStep_Dim As Short      'Schritte der GBS-Weichenstraßen
    Public Shared GBS_WeiStep_X(), GBS_WeiStep_Y() As Byte
    Public Shared GBS_WeiStep_N(), GBS_WeiStep_M(), GBS_WeiStep_S() As Boolean
    Public Shared GBS_WeiStep_V(), GBS_WeiStep_W(), GBS_WeiStep_R() As Char
    Public Shared AllgWeiAus_Ind As Short                        'allgemeine Weichenstraßen-Ausschlüsse
    Public Shared AllgWeiAusStart(), AllgWeiAusZiel() As Byte
    Public Shared WeiGleisNr() As Short                          'Weichengleis-Nummern
    Public Shared WeiGleisGrust() As Char                        'Grundstellung je Weichengleis
    Public Shared WeiGleisNrDim As Short
    Public Shared WeiGruSt_SKM_Dim As Short
    Public Shared WeichenNr As Short
    Public Shared DKWLatNr As Short
    Public Shared SigName_DKW As String
    Public Shared ZielRef() As Short                             'Steuergleis-Zielnummer je Start/Ziel (0-51)
    Public Shared GBS_KoZiNr() As String                         'Konstruktions-Nr., ob Ziel zwischen i - einmal oder f - fortlaufend unterscheidet
    Public Shared GBS_KeyIdNr() As String                        'Key-Nr. vom Optionssymbol auf der anderen Gleisseite fr Bahn-Nr. oder Zhlwerk-Nr. (momentan auch fr beides verfgbar Key 036 und Key 038)
    Public Shared GBS_Index As Short                             'GBS - Index fr Durchlauf der GBS-Zeilen

    ''=== Temporres Laternen-Pub-User ==================================== 
    Public Shared Lat_GleisNr() As Short                         '= Temp. Laternen Gleisnummer
    ''' <summary>
    ''' The letters E, A, V, Y and R are compared as case-sensitive Char values. Unfilled elements
    ''' hold ChrW(0) and match none of them.
    ''' </summary>
    Public Shared Lat_Parm() As Char                             '= Temp. Laternen Parameter: E = Einfahrt, A = Ausfahrt, V = Verbindung,  Y = Yard, R = round           

End Class
