' Merges one record's data into a TX Text Control document by reading the JSON stored in each text
' field's and image's Name, finding the referenced table and row in StringheSQL, and writing a
' formatted value or a generated picture back in place. The work runs in three phases. Text fields
' are filled first, and the scan restarts whenever a field is emptied. A snapshot of the images is
' then replaced with decoded pictures, barcodes or blank slots. Finally every text field whose
' name does not start with "<" is removed, keeping its text. With Sbianca set, read data is
' discarded so every placeholder renders its empty state, and any exception ends the work with
' code E164 and a False result.
Imports System.Globalization
Imports System.IO
Imports DevExpress.Office.Utils
Imports Newtonsoft.Json
Imports TXTextControl
Imports TXTextControl.DocumentServer.PageSetup.Tables

Partial Friend Class CStampa

        ''' <summary>
        ''' Returns True when all three phases finish, and reports failures through errore instead
        ''' of throwing. IndiceRigaDati picks the row only for placeholders whose IR is -1; other
        ''' placeholders use their own fixed row. Testo is modified in place.
        ''' </summary>
        Private Function GiraCampi(ByRef Testo As TextControl, IndiceRigaDati As Integer, ByRef errore As CPocketSell.CErrore, Optional Sbianca As Boolean = False) As Boolean
            Dim TF As TextField = Nothing
            ' errore is reset up front, and only the catch block at the end sets a code on it.
            errore.Reset()
            Try
                ' Ripeti drives the restart. A pass that empties a field sets it and exits the
                ' For, so scanning begins again at index 0. The loop ends after a pass that
                ' completes without emptying any field.
                Dim Ripeti As Boolean = True
                While Ripeti
                    Ripeti = False
                    For kk = 0 To Testo.TextFields.Count - 1
                        TF = Testo.TextFields(kk)
                        Dim jp As Dictionary(Of String, Object) = Nothing

                        ' Only names containing "{" are treated as JSON placeholders. The keys
                        ' read below are NC (column), IR (row), ID (table key), NT (table name),
                        ' TC (type), MS (mask) and QV (may be blank), and a missing key throws
                        ' into the E164 handler. Names already cleared to "" fail this test, which
                        ' stops restarted passes from reprocessing filled fields.
                        If Not IsNothing(TF) AndAlso TF.Name.Contains("{") Then
                            jp = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(TF.Name)
                        End If

                        If Not IsNothing(jp) Then
                            ' A column starting with "$" gets no processing, so the field keeps
                            ' its JSON name and the final cleanup drops it with its existing text.
                            ' A column starting with "<" becomes the field's name, and the cleanup
                            ' keeps such a field as a live field.
                            If Mid(jp("NC").ToString, 1, 1) <> "$" Then
                                If Mid(jp("NC").ToString, 1, 1) = "<" Then
                                    TF.Name = jp("NC").ToString
                                    Continue For
                                Else
                                    Dim VA As Object = Nothing
                                    Dim VF As String = ""

                                    Dim IndiceRigaTab As Integer = CInt(jp("IR"))
                                    Dim idTab As String = jp("ID").ToString
                                    Dim CampoTab As String = jp("NC").ToString
                                    Dim Riga As DataRow = Nothing
                                    Dim nomeTab As String = jp("NT").ToString

                                    ' TC decides every rendering choice below, and the meaning of
                                    ' MS depends on it: a .NET numeric format string for numbers,
                                    ' a keyword for dates, or a JSON object for currency.
                                    Dim TipoCampo As CDati.TipoCampo = CInt(jp("TC"))
                                    Dim MascheraDefinita As String = jp("MS").ToString
                                    Dim Vuotabile As Boolean = jp("QV")

                                    Dim CC As CDati.CCampo = Nothing
                                    ' When the table key is unknown, or the column is neither in
                                    ' the table's Campi nor "ind", CC stays Nothing and the field
                                    ' is left alone until the final cleanup.
                                    If TabelleStringheSQL.ContainsKey(idTab) Then
                                        If TabelleStringheSQL(idTab).Campi.ContainsKey(CampoTab) Then CC = TabelleStringheSQL(idTab).Campi(CampoTab)
                                        ' "ind" is built as an integer field whether or not Campi
                                        ' defines it, so it always formats as a whole number and,
                                        ' because of its name, skips the visibility check further
                                        ' down.
                                        If CampoTab = "ind" Then
                                            CC = New CDati.CCampo("ind", TabelleStringheSQL(idTab).NomeTabella, CDati.TipoCampo.NumeroIntero)
                                            CC.EtichettaCampo = "ind"
                                        End If

                                        If Not IsNothing(CC) Then
                                            If StringheSQL.ContainsKey(idTab) AndAlso StringheSQL(idTab).Rows.Count > 0 Then
                                                ' IR = -1 follows the caller's IndiceRigaDati,
                                                ' clamped to the last row: with 3 rows and
                                                ' IndiceRigaDati 5, row index 2 is read. Errors such
                                                ' as a missing column are swallowed, leaving VA
                                                ' Nothing so the empty-value rules apply.
                                                If IndiceRigaTab = -1 Then
                                                    Try
                                                        If StringheSQL(idTab).Rows.Count - 1 >= IndiceRigaDati Then
                                                            VA = StringheSQL(idTab).Rows(IndiceRigaDati)(CampoTab)

                                                            Riga = StringheSQL(idTab).Rows(IndiceRigaDati)
                                                        Else
                                                            VA = StringheSQL(idTab).Rows(StringheSQL(idTab).Rows.Count - 1)(CampoTab)

                                                            Riga = StringheSQL(idTab).Rows(StringheSQL(idTab).Rows.Count - 1)
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                Else
                                                    ' Any other IR is a one-based fixed row, with 0
                                                    ' treated as 1. IR 2 reads Rows(1), while IR 4
                                                    ' against 3 rows leaves VA Nothing.
                                                    If IndiceRigaTab = 0 Then IndiceRigaTab = 1
                                                    If StringheSQL(idTab).Rows.Count >= IndiceRigaTab Then
                                                        Try
                                                            VA = StringheSQL(idTab).Rows(IndiceRigaTab - 1)(CampoTab)

                                                            Riga = StringheSQL(idTab).Rows(IndiceRigaTab - 1)

                                                        Catch ex As Exception

                                                        End Try
                                                    Else
                                                        VA = Nothing
                                                    End If
                                                End If
                                            End If

                                            ' Sbianca discards the value that was read, so the
                                            ' field goes through the empty-value branch. Riga may
                                            ' still hold the row for FormattaCampo.
                                            If Sbianca Then VA = Nothing

                                            If IsNothing(VA) OrElse IsDBNull(VA) Then
                                                Select Case TipoCampo
                                                    Case CDati.TipoCampo.Testo,
                                                         CDati.TipoCampo.Nota,
                                                         CDati.TipoCampo.Elenco,
                                                         CDati.TipoCampo.Email,
                                                         CDati.TipoCampo.ContatoreGlobale,
                                                         CDati.TipoCampo.SottoTabella,
                                                         CDati.TipoCampo.RipartitoreValore,
                                                         CDati.TipoCampo.ElencoCheck,
                                                         CDati.TipoCampo.ElencoUtenti,
                                                         CDati.TipoCampo.Html
                                                        VF = ""
                                                    Case CDati.TipoCampo.StatoDocumento,
                                                         CDati.TipoCampo.Albero,
                                                         CDati.TipoCampo.PosizioneGeografica,
                                                         CDati.TipoCampo.Link,
                                                         CDati.TipoCampo.Telefono,
                                                         CDati.TipoCampo.ElencoStati,
                                                         CDati.TipoCampo.File
                                                        VF = ""

                                                    Case CDati.TipoCampo.NumeroIntero,
                                                         CDati.TipoCampo.NumeroInteroBIG
                                                        ' QV separates blank from zero: when QV is true the
                                                        ' field prints nothing, otherwise it prints "0".
                                                        If Vuotabile Then VF = "" Else VF = "0"

                                                    ' Percentages use an "n" specifier with a literal
                                                    ' "%" appended, because "P" would multiply by 100. A
                                                    ' mask "P2" becomes "n2", so zero prints "0.00%" in
                                                    ' a culture with dot decimals, or "" when QV is
                                                    ' true.
                                                    Case CDati.TipoCampo.Percentuale
                                                        Dim Maschera As String = "P0"
                                                        If MascheraDefinita <> "" Then
                                                            Maschera = MascheraDefinita
                                                            Maschera = Replace(Maschera, "p", "n")
                                                            Maschera = Replace(Maschera, "P", "n")
                                                        End If
                                                        If Maschera = "P0" Then Maschera = "n"

                                                        Dim dd As Single = 0
                                                        If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera) & "%"

                                                    Case CDati.TipoCampo.NumeroVirgola
                                                        Dim Maschera As String = "n2"
                                                        If MascheraDefinita <> "" Then Maschera = MascheraDefinita

                                                        Dim dd As Single = 0
                                                        If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera)

                                                    ' An empty currency gives "" when QV is true.
                                                    ' Otherwise MS, if present, is JSON whose ND is the
                                                    ' .NET format and CU1 the culture name, falling back
                                                    ' to ElencoValute (keyed by lower-case
                                                    ' "table|column") and then to the current culture.
                                                    ' QV is false inside this branch, so zero is always
                                                    ' formatted, for example "c2" in it-IT gives "0,00
                                                    ' €". Without MS the text is a bare "0".
                                                    Case CDati.TipoCampo.Valuta
                                                        If Vuotabile = False Then
                                                            If MascheraDefinita <> "" Then
                                                                Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(MascheraDefinita)

                                                                Dim Maschera As String = "c2"
                                                                Dim CultureUI As String = ""
                                                                Dim dd As Single = 0

                                                                If Not IsNothing(p) Then
                                                                    Maschera = p("ND").ToString
                                                                    CultureUI = p("CU1").ToString
                                                                    If CultureUI = "" Then
                                                                        If ElencoValute.ContainsKey(LCase(nomeTab & "|" & CampoTab)) Then
                                                                            CultureUI = ElencoValute(LCase(nomeTab & "|" & CampoTab))
                                                                        Else
                                                                            CultureUI = CultureInfo.CurrentCulture.Name
                                                                        End If
                                                                    End If
                                                                End If
                                                                If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera, New CultureInfo(CultureUI))
                                                            Else
                                                                VF = "0"
                                                            End If
                                                        Else
                                                            VF = ""
                                                        End If
                                                    Case CDati.TipoCampo.Check
                                                        VF = "p"
                                                    Case CDati.TipoCampo.Separatore,
                                                         CDati.TipoCampo.Data,
                                                         CDati.TipoCampo.Pulsante
                                                        VF = ""
                                                    ' An unlisted type evaluates CBool(""), which throws
                                                    ' InvalidCastException; the outer handler turns that
                                                    ' into E164 and a False result. Any new TipoCampo
                                                    ' value must therefore be listed in this Select.
                                                    Case Else
                                                        Return CBool("")
                                                End Select
                                            Else
                                                Select Case TipoCampo
                                                    ' Check-list values are comma-separated. Each
                                                    ' trimmed item passes through NT.TRD and the results
                                                    ' are joined with ", ", so "a, b" becomes TRD("a") &
                                                    ' ", " & TRD("b"). Results are cached in
                                                    ' TerminiTradottiListaCheck by raw value, a member
                                                    ' that outlives this call. When
                                                    ' NT.TraduzioniDataBase is Nothing, VF stays "" and
                                                    ' the field is emptied.
                                                    Case CDati.TipoCampo.ElencoCheck
                                                        If Not IsNothing(NT.TraduzioniDataBase) Then
                                                            If TerminiTradottiListaCheck.ContainsKey(VA) Then
                                                                VF = TerminiTradottiListaCheck(VA)
                                                            Else
                                                                Dim VT As String = ""
                                                                Dim kk1() As String = Split(CStr(VA), ",")
                                                                For Each kk2 As String In kk1
                                                                    kk2 = Trim(kk2)
                                                                    VT = VT & NT.TRD(kk2) & ", "
                                                                Next
                                                                ' Drops the trailing separator added by the loop:
                                                                ' "x, y, " becomes "x, y".
                                                                If VT <> "" Then VT = VT.Substring(0, Len(VT) - 2)
                                                                VF = VT
                                                                TerminiTradottiListaCheck.Add(VA, VF)
                                                            End If
                                                        End If

                                                    Case CDati.TipoCampo.Elenco,
                                                         CDati.TipoCampo.StatoDocumento,
                                                         CDati.TipoCampo.Albero,
                                                         CDati.TipoCampo.ElencoStati,
                                                         CDati.TipoCampo.RipartitoreValore
                                                        VF = NT.TRD(VA)

                                                    Case CDati.TipoCampo.NumeroIntero,
                                                         CDati.TipoCampo.NumeroInteroBIG
                                                        ' When QV is true a stored 0 prints as blank; every
                                                        ' other value uses its default ToString.
                                                        If Vuotabile And VA = 0 Then VF = "" Else VF = VA.ToString
                                                    Case CDati.TipoCampo.Data
                                                        If (IsDBNull(VA)) Then
                                                            VF = ""
                                                        Else
                                                            Dim Data As Date = VA
                                                            ' MS picks the date form, all in the current
                                                            ' culture: "data"/"date" give the short date,
                                                            ' "ora"/"time" the short time, and "dataora" the
                                                            ' full date and time. Any other non-empty mask
                                                            ' matches none of them, leaves VF "" and empties the
                                                            ' field. Without a mask the raw value's ToString is
                                                            ' used.
                                                            If MascheraDefinita <> "" Then
                                                                If MascheraDefinita = "data" Or MascheraDefinita = "date" Then VF = Data.ToShortDateString
                                                                If MascheraDefinita = "ora" Or MascheraDefinita = "time" Then VF = Data.ToShortTimeString
                                                                If MascheraDefinita = "dataora" Then VF = Data.ToString
                                                            Else
                                                                VF = VA.ToString
                                                            End If
                                                        End If

                                                    Case CDati.TipoCampo.NumeroVirgola
                                                        Dim Maschera As String = "n2"
                                                        If MascheraDefinita <> "" Then Maschera = MascheraDefinita

                                                        Dim dd As Double = VA
                                                        If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera)

                                                    Case CDati.TipoCampo.Percentuale
                                                        Dim Maschera As String = "P0"
                                                        If MascheraDefinita <> "" Then
                                                            Maschera = MascheraDefinita

                                                            Maschera = Replace(Maschera, "p", "n")
                                                            Maschera = Replace(Maschera, "P", "n")
                                                        End If
                                                        ' The default mask "P0" becomes "n0", so a stored 15
                                                        ' prints "15%" and not the 1500% the "P" specifier
                                                        ' would produce. A mask "p1" becomes "n1" and prints
                                                        ' "15.0%" with dot decimals.
                                                        If Maschera = "P0" Or Maschera = "P" Then Maschera = "n0"

                                                        Dim dd As Double = VA
                                                        If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera) & "%"

                                                    ' Unlike the empty case, a currency without MS uses
                                                    ' "c2" in it-IT, so 1234.5 prints "1.234,50 €". With
                                                    ' MS, the ND/CU1 lookup and its fallbacks mirror the
                                                    ' empty-value branch.
                                                    Case CDati.TipoCampo.Valuta
                                                        Dim Maschera As String = "c2"
                                                        Dim CultureUI As String = "it-IT"
                                                        Dim dd As Double = VA
                                                        If MascheraDefinita <> "" Then
                                                            Dim p As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(MascheraDefinita)
                                                            If Not IsNothing(p) Then
                                                                Maschera = p("ND").ToString
                                                                CultureUI = p("CU1").ToString
                                                                If CultureUI = "" Then
                                                                    If ElencoValute.ContainsKey(LCase(nomeTab & "|" & CampoTab)) Then
                                                                        CultureUI = ElencoValute(LCase(nomeTab & "|" & CampoTab))
                                                                    Else
                                                                        CultureUI = CultureInfo.CurrentCulture.Name
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                        If dd = 0 And Vuotabile Then VF = "" Else VF = dd.ToString(Maschera, New CultureInfo(CultureUI))

                                                    ' Check boxes are written straight into the field:
                                                    ' true gives Chr(254), false gives "p", and the
                                                    ' field's characters are then set to Wingdings.
                                                    ' Selection.Start is zero-based while the field's
                                                    ' Start is one-based, hence the -1.
                                                    Case CDati.TipoCampo.Check
                                                        If CBool(VA) Then
                                                            TF.Text = Chr(254)

                                                        Else
                                                            TF.Text = "p"
                                                        End If
                                                        Testo.Selection.Start = TF.Start - 1
                                                        Testo.Selection.Length = TF.Length
                                                        Dim dd = Testo.Selection.Text
                                                        Testo.Selection.FontName = "Wingdings"

                                                    Case Else
                                                        VF = CStr(VA)
                                                End Select
                                            End If
                                            ' Every column except "ind" is blanked when NT.NPER
                                            ' rejects its Visualizzabile setting, which then sends
                                            ' it down the emptying path below.
                                            If CC.NomeCampo <> "ind" Then
                                                If NT.NPER(CC.Visualizzabile) = False Then VF = ""
                                            End If

                                            ' Per-column formatting is keyed by "idTab-column".
                                            ' Riga is passed as found and is Nothing when no row
                                            ' was read.
                                            If FormattazioniCampi.ContainsKey(idTab & "-" & CampoTab) Then FormattaCampo(Testo, TF, FormattazioniCampi(idTab & "-" & CampoTab), Riga)

                                            ' The expression parses as (TipoCampo = Check) =
                                            ' False, so this branch covers every non-Check type.
                                            ' Check fields already had their text set above, and
                                            ' only Sbianca rewrites them here.
                                            If TipoCampo = CDati.TipoCampo.Check = False Then
                                                TF.Text = VF
                                                ' Emptying a field clears its Name so it no longer
                                                ' contains "{" and is skipped on later passes. It
                                                ' then abandons this enumeration and restarts it
                                                ' through Ripeti.
                                                If VF = "" Then
                                                    TF.Name = ""
                                                    Ripeti = True
                                                    Exit For
                                                End If
                                            Else
                                                ' In blank mode a check field is left empty when QV
                                                ' is true, and otherwise is shown as "p" in
                                                ' Wingdings, the same rendering used for a false
                                                ' value.
                                                If Sbianca Then
                                                    If Vuotabile Then
                                                        TF.Text = ""
                                                    Else
                                                        TF.Text = "p"
                                                        Testo.Selection.Start = TF.Start - 1
                                                        Testo.Selection.Length = TF.Length
                                                        Dim dd = Testo.Selection.Text
                                                        Testo.Selection.FontName = "Wingdings"
                                                    End If
                                                End If
                                            End If

                                            ' Clearing the name marks the field as filled; the
                                            ' cleanup phase later removes the field but keeps its
                                            ' text.
                                            TF.Name = ""
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End While

                ' The images are copied first because each replacement removes one image from
                ' Testo.Images and adds another. Iterating the copy keeps indices stable and never
                ' revisits the newly added images.
                Dim ElencoImmagini As New List(Of TXTextControl.Image)
                For ii = 0 To Testo.Images.Count - 1
                    ElencoImmagini.Add(Testo.Images(ii))
                Next
                For kk = 0 To ElencoImmagini.Count - 1
                    Dim Immagine As TXTextControl.Image = ElencoImmagini(kk)
                    Dim m1 As Dictionary(Of String, Object) = Nothing
                    If IsNothing(Immagine) Then
                        m1 = Nothing
                    Else
                        Try
                            ' Names that are not valid JSON throw and are ignored, leaving m1
                            ' Nothing so the image stays as it is.
                            m1 = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(Immagine.Name)

                        Catch ex As Exception

                        End Try

                    End If
                    If Not IsNothing(m1) Then
                        If m1.ContainsKey("NC") Then
                            If m1("NC").ToString <> "" Then
                                Dim NomeCampoTabella As String = m1("NC").ToString

                                Dim IndiceRigaTabella As Integer = CInt(m1("IR"))
                                Dim idTabella As String = m1("ID").ToString

                                Dim VA As Object = DBNull.Value
                                ' Row selection mirrors the text-field rules: IR -1 follows
                                ' IndiceRigaDati clamped to the last row, and otherwise IR is
                                ' one-based with 0 read as 1. The value comes from
                                ' RecuperaImmagine and stays DBNull when nothing matches or the
                                ' call throws.
                                If StringheSQL.ContainsKey(idTabella) AndAlso StringheSQL(idTabella).Rows.Count > 0 Then
                                    If IndiceRigaTabella = -1 Then
                                        Try
                                            If StringheSQL(idTabella).Rows.Count - 1 >= IndiceRigaDati Then
                                                VA = RecuperaImmagine(StringheSQL(idTabella).Rows(IndiceRigaDati), m1("NT").ToString, NomeCampoTabella, errore)
                                            Else
                                                VA = RecuperaImmagine(StringheSQL(idTabella).Rows(StringheSQL(idTabella).Rows.Count - 1), m1("NT").ToString, NomeCampoTabella, errore)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Else
                                        If IndiceRigaTabella = 0 Then IndiceRigaTabella = 1

                                        If StringheSQL(idTabella).Rows.Count >= IndiceRigaTabella Then
                                            Try
                                                VA = RecuperaImmagine(StringheSQL(idTabella).Rows(IndiceRigaTabella - 1), m1("NT").ToString, NomeCampoTabella, errore)
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If
                                End If

                                If Sbianca Then VA = DBNull.Value

                                Dim Bianca As Boolean = False

                                If IsDBNull(VA) Then Bianca = True
                                If IsNothing(VA) Then Bianca = True
                                ' Missing data, including every slot in blank mode, is handed to
                                ' ImmagineBianca instead of producing a picture.
                                If Bianca Then
                                    '---inserire immagine di uno spazio
                                    ImmagineBianca(Testo, Immagine)
                                Else
                                    ' Without a BARCODE key the value is treated as image bytes.
                                    ' Bytes that fail to decode fall back to the vuoto32 resource
                                    ' instead of failing the method.
                                    If Not m1.ContainsKey("BARCODE") Then

                                        Dim VAImg As Byte() = CType(VA, Byte())
                                        Dim mstream As New MemoryStream(VAImg, 0, VAImg.Length)
                                        mstream.Write(VAImg, 0, VAImg.Length)

                                        Dim mImmagine As System.Drawing.Image
                                        Try
                                            mImmagine = System.Drawing.Image.FromStream(mstream, True)
                                        Catch ex As Exception
                                            mImmagine = My.Resources.Resources.vuoto32
                                        End Try

                                        '---prende i valori dei ridimensionamenti vecchi (ridimensionamento dello slot) ---
                                        Dim nAltezza As Integer = (Immagine.Size.Height / 15 / 100) * Immagine.VerticalScaling
                                        Dim nLarghezza As Integer = (Immagine.Size.Width / 15 / 100) * Immagine.HorizontalScaling

                                        '---scala in base ai valori del l'area attraverso Geometria---
                                        Dim nImmagine As System.Drawing.Image = NT.ScalaImmagine(mImmagine, nLarghezza * 2, nAltezza * 2, True)

                                        '---prende dimensione (considera risoluzione di 15 twip x pixel) dell'immagine originale---
                                        Dim DimensioneImmagine As New Size(Immagine.Size.Width, Immagine.Size.Height)

                                        ' Position, text position and mode are captured before
                                        ' Remove, so the replacement can be inserted where the
                                        ' original was. A character-anchored image returns at its
                                        ' text position; any other returns at its point with its
                                        ' mode.
                                        Dim PuntoImmagineX As Integer = Immagine.Location.X
                                        Dim PuntoImmagineY As Integer = Immagine.Location.Y
                                        Dim PuntoImmagine As Integer = Immagine.TextPosition
                                        Dim ModoImmagine As ImageInsertionMode = Immagine.InsertionMode

                                        '---sostituisce l'immagine---
                                        Testo.Images.Remove(Immagine)

                                        Dim nImg As New TXTextControl.Image(nImmagine)
                                        ' The picture was requested from NT.ScalaImmagine at twice
                                        ' the slot's pixel size, and the 50% scaling here offsets
                                        ' that doubling.
                                        nImg.HorizontalScaling = 50
                                        nImg.VerticalScaling = 50

                                        '---visualizza immagine---
                                        If ModoImmagine = ImageInsertionMode.AsCharacter Then
                                            Testo.Images.Add(nImg, PuntoImmagine)
                                        Else
                                            Testo.Images.Add(nImg, New Point(PuntoImmagineX, PuntoImmagineY), ModoImmagine)
                                        End If
                                    Else
                                        ' The barcode control is sized with the same
                                        ' twips-to-pixels and scaling arithmetic: 3000 twips wide
                                        ' at 100% gives 200 pixels.
                                        CodiceBarre.Width = (Immagine.Size.Width / 15) * Immagine.HorizontalScaling / 100
                                        CodiceBarre.Height = (Immagine.Size.Height / 15) * Immagine.VerticalScaling / 100

                                        CodiceBarre.AutoModule = True
                                        ' The stored BARCODE number plus one is matched against
                                        ' BarCodeSymbology. A value that matches no case leaves
                                        ' CodiceBarre with the symbology set for an earlier image,
                                        ' since the control is shared.
                                        Select Case CInt(m1("BARCODE") + 1)
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Codabar
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.CodabarGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code11
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code11Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code128
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code128Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code39
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code39Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code39Extended
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code39ExtendedGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code93
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code93Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Code93Extended
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Code93ExtendedGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.CodeMSI
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.CodeMSIGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.DataBar
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.DataBarGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.DataMatrix
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.DataMatrixGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.DataMatrixGS1
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.DataMatrixGS1Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.EAN128
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.EAN128Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.EAN13
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.EAN13Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.EAN8
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.EAN8Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Industrial2of5
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Industrial2of5Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.IntelligentMail
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.IntelligentMailGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.IntelligentMailPackage
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.IntelligentMailPackageGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Interleaved2of5
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Interleaved2of5Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.ITF14
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.ITF14Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.Matrix2of5
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.Matrix2of5Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.PDF417
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.PDF417Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.PostNet
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.PostNetGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.QRCode
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.QRCodeGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.UPCA
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.UPCAGenerator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.UPCE0
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.UPCE0Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.UPCE1
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.UPCE1Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.UPCSupplemental2
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.UPCSupplemental2Generator
                                            Case DevExpress.XtraPrinting.BarCode.Native.BarCodeSymbology.UPCSupplemental5
                                                CodiceBarre.Symbology = New DevExpress.XtraPrinting.BarCode.UPCSupplemental5Generator
                                        End Select
                                        ' VA is the text to encode. An empty string gets a blank
                                        ' slot instead of a drawn barcode.
                                        CodiceBarre.Text = VA
                                        If VA = "" Then
                                            ImmagineBianca(Testo, Immagine)
                                        Else
                                            ' The control is drawn into a bitmap of its own size.
                                            ' That bitmap is inserted without extra scaling, at
                                            ' the original image's position and mode as in the
                                            ' picture path.
                                            Dim NuovaImmagine As New Bitmap(CodiceBarre.Width, CodiceBarre.Height)

                                            CodiceBarre.DrawToBitmap(NuovaImmagine, CodiceBarre.ClientRectangle)
                                            Dim ModoImmagine As ImageInsertionMode = Immagine.InsertionMode
                                            Dim PuntoImmagineX As Integer = Immagine.Location.X
                                            Dim PuntoImmagineY As Integer = Immagine.Location.Y
                                            Dim PuntoImmagine As Integer = Immagine.TextPosition
                                            Testo.Images.Remove(Immagine)

                                            Dim NuovaImmagineT As New TXTextControl.Image(NuovaImmagine)
                                            If ModoImmagine = ImageInsertionMode.AsCharacter Then
                                                Testo.Images.Add(NuovaImmagineT, PuntoImmagine)
                                            Else
                                                Testo.Images.Add(NuovaImmagineT, New Point(PuntoImmagineX, PuntoImmagineY), ModoImmagine)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' Cleanup removes every text field whose name does not start with "<", including
                ' filled fields named "" and untouched JSON placeholders; the True argument keeps
                ' each field's text in the document. Each removal shrinks the collection, so the
                ' scan restarts until a full pass removes nothing, leaving only "<" fields.
                Dim Ripeti2 As Boolean = True
                While Ripeti2
                    Ripeti2 = False
                    For kk = 0 To Testo.TextFields.Count - 1
                        Dim T As TextField = Testo.TextFields(kk)
                        If Mid(T.Name, 1, 1) <> "<" Then
                            Testo.TextFields.Remove(T, True)
                            Ripeti2 = True
                            Exit For
                        End If
                    Next
                End While

            Catch ex As Exception
                ' TF still refers to the last text field visited in the first phase, so failures
                ' in the image or cleanup phases are also reported with that field's name.
                errore.CodiceErrore = "E164"
                If Not IsNothing(TF) Then
                    errore.MessaggioErrore = ex.Message & " (" & TF.Name & ")"
                Else

                    errore.MessaggioErrore = ex.Message
                End If
                Return False
            End Try

            Return True
        End Function

End Class
