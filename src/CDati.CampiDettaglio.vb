' Saves one detail record and its attached files to the database and returns False, with errore
' filled, at the first failed step. A detail counts as new when its gguid is empty or six
' characters long; it then gets a bare inserted row and, offline from local counters or online
' from the cloud sync, values for its empty counter fields. A single UPDATE is then built from the
' fields whose current value differs from ValoreCampoOLD, and pending file insertions and
' deletions are applied. After that every old value is reset to the current one, the queued
' counters are written, and the allocator checks run. ContatoriDaSalvare and FileDaSpostare are
' filled during the field passes and read only in the last two steps.
Partial Class CDati


  ''' <summary>
  ''' errore is reset on entry, so a True result carries no earlier message.
  ''' </summary>
  Function SalvaCampiDettaglio(ByVal Dettaglio As Zenrerex.IDettaglio, ByVal Sistema As Zenrerex.CSistema, ByRef errore As CPocketSell.CErrore) As Boolean
    Dim comando As String
    errore.Reset()
    Try

      Dim FileDaSpostare As New List(Of Object())
      Dim ContatoriDaSalvare As New List(Of Object())
      ' The keys are copied into a new list, so the loops that use ElencoCampi enumerate a fixed
      ' snapshot.
      Dim ElencoCampi As New List(Of String)(Dettaglio.ElencoCampi.Keys)


      Dim NuovoDetail As Boolean = False
      'controllo se è nuovo dettaglio
      If Dettaglio.ElencoCampi("gguid")(False) = "" Or Len(Dettaglio.ElencoCampi("gguid")(False)) = 6 Then
        '    SE SI:
        '    1.prendo l'INDICE
        '    2.salvo per primo i campi di heading
        MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    INTESTO NUOVO DETTAGLIO")
        ' The index is fetched before the INSERT because the INSERT writes it as a column.
        Dettaglio.ElencoCampi("ind")(False) = MMain.DB.RecuperaIND(Dettaglio.NomeTabella, Sistema)
        Dim AA As Guid = Guid.NewGuid
        Dim ggg = AA.ToString
        ' The info table keeps one row under a fixed gguid. Any existing row with that gguid is
        ' deleted first, so the INSERT cannot collide.
        If Dettaglio.NomeTabella = "info" Then
          ggg = "00000000-0000-1111-1111-000000000000"
          If Not Sistema.EseguiSQL("DELETE FROM [info] WHERE gguid='00000000-0000-1111-1111-000000000000'", errore, "124B", False) Then Return False
        End If

        ' Only the bookkeeping columns are inserted, with eli, arc, dsq1 and dsq2 at 0 and the
        ' text columns empty. Every other column is filled by the UPDATE built below.
        If Not Sistema.EseguiSQL("INSERT INTO " & Dettaglio.NomeTabella & "(gguid,utc,tidc,uta,eli,arc,ind,tap,gguidp,dsp,dsc,dsq1,dsq2) VALUES ('" & ggg & "','" & MMain.NT.CONVAP(Sistema.NomeUtente) & "'," & MMain.NT.NTID & ",'" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("uta")(False)) & "',0,0," & Dettaglio.ElencoCampi("ind")(False) & ",'','','','',0,0)", errore, "124", False) Then Return False

        Dettaglio.ElencoCampi("gguid")(False) = ggg
        ' Setting the old value equal to the new gguid keeps the diff from treating gguid as
        ' changed.
        Dettaglio.ElencoCampi("gguid").ValoreCampoOLD = ggg
        ' With the old ut emptied, the user name set a few lines below always differs from it, so
        ' a new row gets its ut written.
        Dettaglio.ElencoCampi("ut").ValoreCampoOLD = ""
        NuovoDetail = True
      End If

      ' tid and ut are refreshed on every save. They reach the UPDATE only when they differ from
      ' their old values.
      Dettaglio.ElencoCampi("tid")(False) = MMain.NT.NTID
      Dettaglio.ElencoCampi("ut")(False) = Sistema.NomeUtente

      If Sistema.Cloud = False Then
        ' SISTEMA OFFLINE
        ' SALVO ANCHE I CONTATORI IN LOCALE
        If NuovoDetail Then
          MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    AGGIORNO CONTATORI OFFLINE")
          ' A field qualifies only if its value is empty, equals its old value and its parameters
          ' hold gcounter. A counter the user filled in by hand is therefore kept.
          For Each NomeCampo As String In Dettaglio.Contatori
            'se non è stato modificato il valore, non è vuoto e ha le proprietà contatore
            If Dettaglio.ElencoCampi(NomeCampo)(False) = Dettaglio.ElencoCampi(NomeCampo).ValoreCampoOLD And Dettaglio.ElencoCampi(NomeCampo)(False) = "" And Dettaglio.ElencoCampi(NomeCampo).Parametri.ContainsKey("gcounter") Then
              'PROCEDO AL RECUPERO DEL NUOVO VALORE, CHE ANDRO' A SALVARE NEL DETTLGIO E NEL CONTATORE
              Dim IDcontatore As String = Dettaglio.ElencoCampi(NomeCampo).Parametri("gcounter").ToString
              ' ValoreContatore starts at 0 and is the number queued for so_counters. The
              ' function's return value is what goes into the field.
              Dim ValoreContatore As Single = 0
              Dettaglio.ElencoCampi(NomeCampo)(False) = ValoreNuovoContatore(Sistema, IDcontatore, ValoreContatore, False)
              ' The visible control, if there is one, is updated to show the new counter value.
              If Not IsNothing(Dettaglio.ElencoCampi(NomeCampo).Controllo) Then
                Dettaglio.ElencoCampi(NomeCampo).Controllo(False) = Dettaglio.ElencoCampi(NomeCampo)(False)
              End If
              MMain.NT.CambioValoreCampoDettaglio(Dettaglio, Dettaglio.ElencoCampi(NomeCampo))
              ' Counters are only queued here and are written after the detail UPDATE and file
              ' handling.
              ContatoriDaSalvare.Add(New Object() {IDcontatore, ValoreContatore})

              ''lancio lo script post variazione del contatore
              If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & 39) Then
                If Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & 39).Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then
                  MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                End If
              End If

              ' Every LUA script under that key sees this detail through dataview. A failed script
              ' returns False here, after the INSERT of the new row has already run.
              If Sistema.IndiceScriptLUA.ContainsKey(Dettaglio.NomeTabella & "-" & 39) Then
                For Each ScriptDaEseguire As CLUA.CScriptLUA In Sistema.IndiceScriptLUA(Dettaglio.NomeTabella & "-" & 39)
                  CType(ScriptDaEseguire.Script.Globals("dataview"), CLUA.DataView).Dettaglio = Dettaglio
                  If Not MMain.LUA.Esegui(ScriptDaEseguire, errore, True) Then Return False

                Next
              End If

            End If
          Next

        End If

      Else
        'SISTEMA ONLINE
        'SE è NUOVO DETTAGLIO, hò CONTATORI DA SALVARE E
        'LA FLAG SincronizzaSuSalva e TRUE ALLORA
        'VADO ONLINE E RECUPERO IL NUOVO VALORE PER L'UTENTE CORRENTE.
        If NuovoDetail And Sistema.SincronizzaSuSalva Then
          MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    AGGIORNO CONTATORI ONLINE")
          ' Each entry holds the counter gguid and the field object, plus the date field when
          ' cmpsync names one that exists.
          Dim ListaMod As New List(Of Dictionary(Of String, Object))
          For Each NomeCampo As String In Dettaglio.Contatori
            'se non è stato modificato il valore, non è vuoto e ha le proprietà contatore
            If Dettaglio.ElencoCampi(NomeCampo)(False) = Dettaglio.ElencoCampi(NomeCampo).ValoreCampoOLD And Dettaglio.ElencoCampi(NomeCampo)(False) = "" And Dettaglio.ElencoCampi(NomeCampo).Parametri.ContainsKey("gcounter") Then
              'PROCEDO AL RECUPERO DEL NUOVO VALORE DOPO DEL DETTAGLIO e delle altre modifiche di dettaglio, che ovviamente non devono essere salvate in locale in cache
              Dim riga As New Dictionary(Of String, Object)
              riga.Add("gguid", Dettaglio.ElencoCampi(NomeCampo).Parametri("gcounter").ToString)
              riga.Add("campo", Dettaglio.ElencoCampi(NomeCampo))
              If Dettaglio.ElencoCampi(NomeCampo).Parametri.ContainsKey("cmpsync") Then
                'vedo se ce un campo di data che devo sincronizzare
                Dim pdata As String = ""
                pdata = Dettaglio.ElencoCampi(NomeCampo).Parametri("cmpsync").ToString
                If pdata <> "" Then
                  ' The cmpsync value goes through NPAR before lookup, and a name not in
                  ' ElencoCampi is ignored.
                  If Dettaglio.ElencoCampi.ContainsKey(MMain.NT.NPAR(pdata)) Then
                    riga.Add("campodata", Dettaglio.ElencoCampi(MMain.NT.NPAR(pdata)))
                  End If
                End If
              End If
              ListaMod.Add(riga)

            End If
          Next
          ' No warning and no request are made when no field qualified.
          If ListaMod.Count > 0 Then
            If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaWarning(MMain.NT.TR("DOWNCOUNTER"))
            Dim Sincro As New CSincro
            For Each riga As Dictionary(Of String, Object) In ListaMod
              ' The result is read for valore (field text), numero (counter value) and data
              ' (date). Nothing means failure.
              Dim NuovoValoreContatore As Dictionary(Of String, Object) = Sincro.RecuperaValoreContatore(MMain.NT.AccountMCP(MMain.NT.AccountAttuale), Sistema, riga("gguid"), errore)
              ' A failed fetch only warns and moves to the next counter, leaving this field empty
              ' and nothing queued for it.
              If IsNothing(NuovoValoreContatore) Then
                If Not IsNothing(MMain.FM) Then
                  MMain.FM.VisualizzaWarning(errore.MessaggioErrore)
                  If Not IsNothing(MMain.FM) Then MMain.FM("disablemessage", "") = False
                End If
              Else
                DirectCast(riga("campo"), CCampoControllo)(False) = NuovoValoreContatore("valore").ToString
                If Not IsNothing(CType(riga("campo"), CCampoControllo).Controllo) Then
                  CType(riga("campo"), CCampoControllo).Controllo(False) = CType(riga("campo"), CCampoControllo)(False)
                End If
                MMain.NT.CambioValoreCampoDettaglio(Dettaglio, CType(riga("campo"), CCampoControllo))

                ' Three items are queued here, but only the first two are used when counters are
                ' written.
                ContatoriDaSalvare.Add(New Object() {riga("gguid"), NuovoValoreContatore("numero"), NuovoValoreContatore("data")})
                If riga.ContainsKey("campodata") Then
                  Dim DataDaMet As Date = MMain.NT.NumToTid(NuovoValoreContatore("data"), False)
                  ' An empty date field (Nothing or DBNull) is filled silently with the counter's
                  ' date.
                  Dim CC As Boolean = False
                  If IsNothing(CType(riga("campodata"), CCampoControllo)(False)) Then CC = True
                  If IsDBNull(CType(riga("campodata"), CCampoControllo)(False)) Then CC = True
                  If CC Then
                    CType(riga("campodata"), CCampoControllo)(False) = MMain.NT.NumToTid(NuovoValoreContatore("data"), False)
                    If Not IsNothing(CType(riga("campodata"), CCampoControllo).Controllo) Then
                      CType(riga("campodata"), CCampoControllo).Controllo(False) = CType(riga("campodata"), CCampoControllo)(False)
                    End If
                    MMain.NT.CambioValoreCampoDettaglio(Dettaglio, CType(riga("campodata"), CCampoControllo))
                  Else
                    'mai modificabile, visto che non esiste il controllo non ha un ValoreOriginale
                    Dim DataDaModDett As Date = CType(CType(riga("campodata"), CCampoControllo)(False), Date)
                    ' The last clause parses as (years equal) = False, so the user is asked
                    ' whenever day, month or year differ.
                    If DataDaModDett.Day <> DataDaMet.Day Or DataDaModDett.Month <> DataDaMet.Month Or DataDaModDett.Year = DataDaMet.Year = False Then
                      ' Literal \n and *n* become line breaks, *A* becomes the cloud date and *B*
                      ' the date already in the detail.
                      Dim Messaggio As String = Replace(MMain.NT.TR("CHANGEDATECLOUD"), "\n", vbNewLine)
                      Messaggio = Replace(Messaggio, "*A*", DataDaMet.ToShortDateString)
                      Messaggio = Replace(Messaggio, "*B*", DataDaModDett.ToShortDateString)
                      Messaggio = Replace(Messaggio, "*n*", vbNewLine)
                      ' Only a Yes answer replaces the date. Any other answer keeps the user's
                      ' date.
                      If MMain.NT.CBOX(Messaggio, FMessaggio.TipoPulsanti.SINO, FMessaggio.TipoIcona.Domanda, "OK") = FMessaggio.TipoMessaggio.Si Then
                        CType(riga("campodata"), CCampoControllo)(False) = MMain.NT.NumToTid(NuovoValoreContatore("data"), False)
                        If Not IsNothing(CType(riga("campodata"), CCampoControllo).Controllo) Then
                          CType(riga("campodata"), CCampoControllo).Controllo(False) = CType(riga("campodata"), CCampoControllo)(False)
                        End If
                        MMain.NT.CambioValoreCampoDettaglio(Dettaglio, CType(riga("campodata"), CCampoControllo))
                      End If
                    End If
                  End If
                End If

                ' The post-counter script failure is reported, and the loop continues.
                If Sistema.IndiceScript.ContainsKey(Dettaglio.NomeTabella & "-" & 39) Then
                  If Sistema.IndiceScript(Dettaglio.NomeTabella & "-" & 39).Execute(MMain.FM, MMain.NT, MMain.DB, Dettaglio, errore) = False Then
                    If Not IsNothing(MMain.FM) Then MMain.FM.VisualizzaErrore(errore.MessaggioErrore)
                    If Not IsNothing(MMain.FM) Then MMain.FM("disablemessage", "") = False
                  End If
                End If
              End If
            Next
            ' disablemessage is reset once after all counters, whether or not any fetch failed.
            If Not IsNothing(MMain.FM) Then MMain.FM("disablemessage", "") = False
          End If

        End If
      End If

      '  6.adesso salvo il resto dei campi
      MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    CREO STRINGA SQL DETTAGLIO DA SALVARE")

      ' Each column name enters the SET list at most once, even if several branches below would
      ' add it.
      Dim CampoGiaSalvato As New List(Of String)
      Dim Comando2 As String = "UPDATE " & Dettaglio.NomeTabella & " SET "
      Dim ModificheDettaglio As Boolean = False
      ' Each field is checked against ValoreCampoOLD to decide whether it joins the SET list.
      For Each NomeCampo As String In ElencoCampi
        Dim campo As CDati.CCampoControllo = Dettaglio.ElencoCampi(NomeCampo)
        Console.WriteLine(campo.NomeCampo)
        ' An Html control reloads its content before the field value is read for comparison.
        If campo.TipoCampo = CDati.TipoCampo.Html And Not IsNothing(campo.Controllo) Then
          DirectCast(campo.Controllo, CHtml).ReloadHtml()
        End If
        ' Date fields are handled here because DBNull means no date. A column is written when a
        ' date is cleared, when a non-null date changes, or when a date is set where there was
        ' none.
        If campo.TipoCampo = CDati.TipoCampo.Data Then
          If IsDBNull(campo.ValoreCampoOLD) = False Then
            If IsDBNull(campo(False)) Then
              If CampoGiaSalvato.Contains(campo.NomeCampo) = False Then
                ModificheDettaglio = True
                Comando2 &= "[" & campo.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(campo.TipoCampo, Sistema.TipoDB, campo(False)) & ","
                CampoGiaSalvato.Add(campo.NomeCampo)
              End If
            Else
              If campo(False) <> campo.ValoreCampoOLD Then
                If CampoGiaSalvato.Contains(campo.NomeCampo) = False Then
                  ModificheDettaglio = True
                  Comando2 &= "[" & campo.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(campo.TipoCampo, Sistema.TipoDB, campo(False)) & ","
                  CampoGiaSalvato.Add(campo.NomeCampo)
                End If
              End If
            End If
          Else
            If IsDBNull(campo(False)) = False Then
              If CampoGiaSalvato.Contains(campo.NomeCampo) = False Then
                ModificheDettaglio = True
                Comando2 &= "[" & campo.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(campo.TipoCampo, Sistema.TipoDB, campo(False)) & ","

                CampoGiaSalvato.Add(campo.NomeCampo)
              End If
            End If
          End If

        End If

        'salvo solo i campi che hanno il valore diverso da quello originale o il vecchio valore è nothing
        'e i campi che non hanno il tipo 80.. visto che sono solo separatori
        'e i campi != 700
        If campo.TipoCampo <> CDati.TipoCampo.Separatore _
          And campo.TipoCampo <> CDati.TipoCampo.Pulsante _
          And IsDBNull(campo(False)) = False _
          And campo.TipoCampo <> CDati.TipoCampo.Data Then
          Dim npar As String = Dettaglio.ElencoCampi(NomeCampo).NomeCampo
          ' A field whose old value is Nothing has never been saved, so it is written even when
          ' the comparison finds no difference.
          If campo(False) <> campo.ValoreCampoOLD Or IsNothing(campo.ValoreCampoOLD) Then
            ' gguid, tidc and utc are fixed at insertion and never rewritten here.
            If campo.NomeCampo <> "gguid" And campo.NomeCampo <> "tidc" And campo.NomeCampo <> "utc" Then
              If CampoGiaSalvato.Contains(campo.NomeCampo) = False Then
                ModificheDettaglio = True
                Comando2 &= "[" & campo.NomeCampo & "]=" & MMain.DB.PreparaCampoXSQL(campo.TipoCampo, Sistema.TipoDB, campo(False)) & ","
                CampoGiaSalvato.Add(campo.NomeCampo)
              End If
            End If


            ' Changed Check fields are remembered by name and value for the allocator check at the
            ' end.
            If campo.TipoCampo = CDati.TipoCampo.Check Then
              FileDaSpostare.Add(New Object() {campo.NomeCampo, campo(False)}) 'devo togliere il file - aggiorno anche i wfile####
            End If

            If campo.TipoCampo = TipoCampo.Immagine Then

              ' An image field with a control saves the control's picture straight into
              ' thumb_<field>, passing it as parameter @f.
              If Not IsNothing(campo.Controllo) Then
                If Not IsNothing(CType(campo.Controllo, CImmagine).TextEdit1.Image) Then
                  If Not Sistema.SalvaFile("UPDATE " & Dettaglio.NomeTabella & " SET thumb_" & campo.NomeCampo & "=@f WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'", CTEMPFile.TipoFile.Immagine, CType(campo.Controllo, CImmagine).TextEdit1.Image, Dettaglio.ElencoCampi("gguid")(False), True, errore) Then
                    Return False
                  End If
                End If
              End If

            End If

            If campo.TipoCampo = CDati.TipoCampo.PosizioneGeografica AndAlso campo(False) = "" Then
              'salvo il campo latitudine e longitudine con valore 0
              If CampoGiaSalvato.Contains("lat_" & campo.NomeCampo) = False Then Comando2 &= "lat_" & campo.NomeCampo & "=0," : CampoGiaSalvato.Add("lat_" & campo.NomeCampo)
              If CampoGiaSalvato.Contains("lng_" & campo.NomeCampo) = False Then Comando2 &= "lng_" & campo.NomeCampo & "=0," : CampoGiaSalvato.Add("lng_" & campo.NomeCampo)
            End If

          End If
        End If

      Next
      'tolgo lultima virgola
      Comando2 = Mid(Comando2, 1, Len(Comando2) - 1)
      'aggingo where gguid='00000
      Comando2 &= " WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'"

      ' The UPDATE runs only when some field set ModificheDettaglio. With no change, the trimmed
      ' text would be "UPDATE t SE" plus WHERE and is never executed.
      If ModificheDettaglio Then
        If Not Sistema.EseguiSQL(Comando2, errore, "126", False) Then Return False
      End If

      MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    GESTISCO SALVATAGGIO IMMAGGINI E FILE")
      ' Pending file changes are applied after the detail UPDATE, keyed by the detail's gguid.
      For Each chiave As String In Dettaglio.ElencoTEMPFile.Keys
        Dim TEMPFile As CDati.CTEMPFile = Dettaglio.ElencoTEMPFile(chiave)
        If TEMPFile.Operazione = CDati.CTEMPFile.TipoOperazione.Inserimento Then
          If TEMPFile.Tipo = CDati.CTEMPFile.TipoFile.File Then
            ' An inserted file records its name in file_<field>.
            Comando = "UPDATE " & Dettaglio.NomeTabella & " SET file_" & TEMPFile.NomeCampo & "='" & MMain.NT.CONVAP(TEMPFile.NomeFile) & "' WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'"

            If Not Sistema.EseguiSQL(Comando, errore, "171", False) Then Return False
          End If

          If TEMPFile.Tipo = CDati.CTEMPFile.TipoFile.Immagine Then
            If Not IsNothing(TEMPFile.Thumb) Then
              ' The thumbnail is scaled to a DimensioneThumb square before saving.
              Dim ImmRidotta As Image = MMain.NT.ScalaImmagine(TEMPFile.Thumb, Sistema.DimensioneThumb, Sistema.DimensioneThumb, False)
              Try
                If Not Sistema.SalvaFile("UPDATE " & Dettaglio.NomeTabella & " SET thumb_" & TEMPFile.NomeCampo & "=@f WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'", CTEMPFile.TipoFile.Immagine, ImmRidotta, Dettaglio.ElencoCampi("gguid")(False), True, errore) Then
                  Return False
                End If
              Finally
                ' The scaled copy is disposed even if saving fails, but not when ScalaImmagine
                ' returned the original thumb.
                If ImmRidotta IsNot Nothing AndAlso ImmRidotta IsNot TEMPFile.Thumb Then ImmRidotta.Dispose()
              End Try
            End If
          End If

          'aggiungo le informazioni di questo file nella tabella wfile####
          If Dettaglio.ElencoTEMPFile(chiave).GGUIDRifOLD <> "" Then
          End If
          ' Each inserted file or image is also registered through InserisciFile under its
          ' GGUIDRif.
          If Not MMain.DB.InserisciFile(Sistema, TEMPFile.NomeTabella, TEMPFile.GGUIDRif, TEMPFile.NomeFileIniziale, TEMPFile.File, TEMPFile.Tipo, MMain.NT.NTID, errore) Then
            Return False
          End If
        End If

        ' Clearing the field in memory makes the old-value reset below record the empty value.
        If TEMPFile.Operazione = CDati.CTEMPFile.TipoOperazione.Eliminazione Then
          '       posso solo eliminare il file se sono all'interno di un dettaglio e mantenendo il file esistente
          Dettaglio.ElencoCampi(TEMPFile.NomeCampo)(False) = ""
          If TEMPFile.Tipo = CDati.CTEMPFile.TipoFile.File Then
            ' A deleted file clears file_<field>, a deleted image nulls thumb_<field>, and both
            ' then empty the field column itself.
            Comando = "UPDATE " & Dettaglio.NomeTabella & " SET file_" & TEMPFile.NomeCampo & "='' WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'"
            If Not Sistema.EseguiSQL(Comando, errore, "171", False) Then Return False
          End If

          If TEMPFile.Tipo = CDati.CTEMPFile.TipoFile.Immagine Then
            'eliminao il valore sulle immagini
            If Not Sistema.EseguiSQL("UPDATE " & Dettaglio.NomeTabella & " SET thumb_" & TEMPFile.NomeCampo & "=NULL WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'", errore, "129", False) Then Return False
          End If

          If Sistema.EseguiSQL("UPDATE " & Dettaglio.NomeTabella & " SET " & TEMPFile.NomeCampo & "='' WHERE gguid='" & MMain.NT.CONVAP(Dettaglio.ElencoCampi("gguid")(False)) & "'", errore, "129", False) = False Then Return False
          '   son sicuro che è un file o una immmagine anche perchè i campi stringa posso cancellarli senza l'uso di TempFile
          If MMain.DB.EliminaFile(Sistema, TEMPFile.NomeTabella, TEMPFile.GGUIDRif, TEMPFile.Tipo, errore) = False Then Return False

          'BISOGNA TENERE INCONSIDERAZIONE :"CASCADE DELETE"

        End If
      Next

      ' Old values are reset only after every write above has succeeded, so a failed save keeps
      ' them and the next save diffs again.
      For Each NomeCampo As String In ElencoCampi
        Dettaglio.ElencoCampi(NomeCampo).ValoreCampoOLD = Dettaglio.ElencoCampi(NomeCampo)(False)
      Next


      MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    SALVO I CONTATORI")
      ' Index 0 is the so_counters gguid and index 1 the value written to countervalue, with tid
      ' and ut updated.
      For Each riga In ContatoriDaSalvare
        comando = "UPDATE so_counters SET tid=" & MMain.NT.NTID & ","
        comando &= "ut='" & MMain.NT.CONVAP(Sistema.NomeUtente) & "',"
        comando &= "[countervalue]=" & riga(1).ToString & " WHERE gguid='" & MMain.NT.CONVAP(riga(0)) & "'"
        If Not Sistema.EseguiSQL(comando, errore, "127", False) Then Return False
      Next

      MMain.NT.SalvaFileLog(MMain.NT.PercorsoProgramma & "save_log.txt", "    RICONTROLLO RIPARTITORI")
      ' ConfermeRipartitori rows give the table at 0 and the field at 1, with 2 and 3 passed on. A
      ' check runs only for a changed Check field of this table whose gguidp is set.
      For Each Conferma In Sistema.ConfermeRipartitori
        For Each Editabile In FileDaSpostare
          If Editabile(0) = Conferma(1) And Conferma(0) = Dettaglio.NomeTabella And Dettaglio.ElencoCampi("gguidp")(False) <> "" Then
            If Not ControllaRipartitori(Sistema, Conferma(2), Conferma(3), Conferma(0), Conferma(1), Dettaglio.ElencoCampi("gguidp")(False), errore) Then Return False
          End If
        Next
      Next

    Catch ex As Exception
      ' Any exception ends the save with code E037 and the exception text.
      errore.CodiceErrore = "E037"
      errore.MessaggioErrore = ex.Message
      Return False
    End Try

    ' True is reached only after every step above has succeeded.
    Return True

  End Function

End Class
