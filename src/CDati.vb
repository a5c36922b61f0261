' Turns the field and table metadata in so_tables and so_fields into a plain-text schema
' description, which can be wrapped in a prompt that asks for MySQL queries only. It also lists
' encrypted fields, creates single-column indexes, and reports record usage per table group
' against its limit. It expands matching-condition templates by replacing field tokens, constants
' and special keys with values. Inclusion in the schema depends on each row's "param" JSON, and
' every metadata query reads only rows with eli=0. Errors are reported through a CErrore object,
' or through Errore, by setting CodiceErrore and MessaggioErrore.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows
Imports Newtonsoft.Json

Partial Class CDati


    Private ElencoValute As Dictionary(Of String, Object())


    Structure DatValuta
        Public coddiv As String
        Public descr As String
        Public divisa As String
        Public dec As Integer
        Public decr As String
        Public symbol As String
        Public simdec As Boolean
    End Structure

    ''' <summary>
    ''' Wraps the given schema text between fixed Instructions/Context headers and a rules section,
    ''' with each line ending in CRLF. DescrizioneAI is inserted verbatim, so any formatting it
    ''' carries reaches the prompt unchanged.
    ''' </summary>
    Public Function IstruzioniAI(DescrizioneAI As String) As String
        Dim Istruzione As String = ""
        Istruzione &= "### Instructions:" & vbCrLf
        Istruzione &= "You are a very intelligent AI assitasnt who is expert in identifying relevant questions from user and converting into sql queries to generate correct answer." & vbCrLf
        Istruzione &= "Please use the below context to write the mysql queries , don't use other sql query system." & vbCrLf
        Istruzione &= vbCrLf
        Istruzione &= "### Context:" & vbCrLf
        Istruzione &= "you must query against the connected database." & vbCrLf
        Istruzione &= DescrizioneAI & vbCrLf
        Istruzione &= "### rules:" & vbCrLf
        Istruzione &= "Just reply with the sql query. Do not say anything else do not create join to tables if they are not listed in the 'relationships between database tables' section." & vbCrLf
        Istruzione &= "As an expert you must use joins whenever required." & vbCrLf


        Return Istruzione
    End Function


    ''' <summary>
    ''' Works in three passes: it collects AI-enabled tables, then their AI-enabled fields, then
    ''' writes the text. A table with no qualifying field is left out of both the table count and
    ''' the column lines. It returns "" when no table qualifies.
    ''' </summary>
    Public Function CreaDescrizioneAI(ByRef Sistema As CSistema, Optional ConIstruzioni As Boolean = True) As String
        Dim descrizione As String = ""
        Dim Tabelle As New Dictionary(Of String, TabellaAI)
        Dim DTT = Sistema.Tabella("SELECT tablename,param,tablelabel FROM so_tables WHERE eli=0")
        For Each drT As DataRow In DTT.Rows
            ' The param column must hold a JSON object. The "processai" flag is compared to 1
            ' through late binding, so both a numeric 1 and a string "1" pass.
            Dim ParamJsonT As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(drT.Item("param"))
            If ParamJsonT.ContainsKey("processai") AndAlso ParamJsonT("processai") = 1 Then
                ' Tables whose name starts with "so_" or "lo_" are skipped. For example,
                ' "so_fields" is dropped and "orders" is kept. A name that appears twice is only
                ' added once.
                If Not Tabelle.ContainsKey(drT.Item("tablename")) And Mid(drT.Item("tablename"), 1, 3) <> "so_" And Mid(drT.Item("tablename"), 1, 3) <> "lo_" Then
                    Dim Tabella As New TabellaAI
                    Tabella.NomeTabella = drT.Item("tablename")
                    Tabella.Parametri = ParamJsonT
                    Tabella.Campi = New Dictionary(Of String, TabellaAI.CampoAI)
                    Tabelle.Add(drT.Item("tablename"), Tabella)
                End If
            End If
        Next

        For Each NomeTab As String In Tabelle.Keys
            ' Single quotes in the table name are doubled so the name can sit inside the SQL
            ' string literal.
            Dim DT = Sistema.Tabella("SELECT fieldname,tablename,param,fieldtype FROM so_fields WHERE eli=0 and tablename='" & Replace(NomeTab, "'", "''") & "'")
            For Each dr As DataRow In DT.Rows
                Dim ParamJson As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(dr.Item("param"))
                If ParamJson.ContainsKey("processai") AndAlso ParamJson("processai") = 1 Then
                    ' When a field name repeats for a table, the first row wins. fieldtype is
                    ' stored as an integer and mapped to a type label further down.
                    If Not Tabelle(dr.Item("tablename")).Campi.ContainsKey(dr.Item("fieldname")) Then
                        Dim campo As New TabellaAI.CampoAI
                        campo.NomeCampo = dr.Item("fieldname")
                        campo.TipoCampo = CInt(dr.Item("fieldtype"))
                        Tabelle(dr.Item("tablename")).Campi.Add(dr.Item("fieldname"), campo)
                    End If
                End If
            Next
        Next

        Dim contae As Integer = 0
        Dim ElencoTabelle As String = ""
        Dim ElencoNomiTabelle As New List(Of String)
        For Each tabella In Tabelle.Keys
            ' Only tables that received at least one field are counted and named. This keeps the
            ' count in the header sentence consistent with the column lines written later.
            If Tabelle(tabella).Campi.Count > 0 Then
                ElencoNomiTabelle.Add(tabella)
                ElencoTabelle &= tabella & ","
                contae += 1
                Dim Totale As Integer = DTT.Select("tablename='" & tabella & "'").Count
            End If
        Next

        If contae = 0 Then Return ""
        ' Mid drops the trailing comma of the joined list. For example, "orders,customers," gives
        ' "It has total 2 tables , these are orders,customers.".
        descrizione &= "It has total " & contae & " tables , these are " & Mid(ElencoTabelle, 1, Len(ElencoTabelle) - 1) & "." & vbCrLf
        Dim ElencoCampi As String = ""
        Dim TipoDato As String = ""
        For Each tabella In Tabelle.Keys
            If Tabelle(tabella).Campi.Count = 0 Then Continue For

            ' Every table line declares gguid as a string primary key, whether or not gguid is
            ' among the selected fields.
            descrizione &= "Table " & tabella & " has these columns:gguid (is string) is primary key,"
            Dim Elenco As String = ""
            For Each campo In Tabelle(tabella).Campi.Keys
                Dim cc = Tabelle(tabella).Campi(campo)
                TipoDato = ""
                ' Maps each field type to the label shown to the model. A type without a Case here
                ' keeps TipoDato empty, and that field is then left out of the column list.
                Select Case cc.TipoCampo
                    Case TipoCampo.Albero
                        TipoDato = "(is string)"
                    Case TipoCampo.Check
                        TipoDato = "(is integer)"
                    Case TipoCampo.Colore
                        TipoDato = "(is integer)"
                    Case TipoCampo.Data
                        TipoDato = "(is datetime)"
                    Case TipoCampo.Elenco
                        TipoDato = "(is string)"
                    Case TipoCampo.Email
                        TipoDato = "(is string)"
                    Case TipoCampo.ElencoStati
                        TipoDato = "(is string)"
                    Case TipoCampo.File
                        TipoDato = "(is string)"
                    Case TipoCampo.Firma
                        TipoDato = "(is string)"
                    Case TipoCampo.Html
                        TipoDato = "(is string)"
                    Case TipoCampo.Immagine
                        TipoDato = "(is string)"
                    Case TipoCampo.Link
                        TipoDato = "(is string)"
                    Case TipoCampo.Nota
                        TipoDato = "(is string)"
                    Case TipoCampo.NumeroInteroBIG
                        TipoDato = "(is double)"
                    Case TipoCampo.NumeroVirgola
                        TipoDato = "(is double)"
                    Case TipoCampo.Percentuale
                        TipoDato = "(is double)"
                    Case TipoCampo.PosizioneGeografica
                        TipoDato = "(is string)"
                    Case TipoCampo.RipartitoreValore
                        TipoDato = "(is string)"
                    Case TipoCampo.Separatore
                        TipoDato = "(is string)"
                    Case TipoCampo.SottoTabella
                        TipoDato = "(is string)"
                    Case TipoCampo.StatoDocumento
                        TipoDato = "(is string)"
                    Case TipoCampo.ContatoreGlobale
                        TipoDato = "(is string)"
                    Case TipoCampo.NumeroIntero
                        TipoDato = "(is integer)"
                    Case TipoCampo.Telefono
                        TipoDato = "(is string)"
                    Case TipoCampo.Testo
                        TipoDato = "(is string)"
                    Case TipoCampo.Valuta
                        TipoDato = "(is double)"
                    Case TipoCampo.ElencoCheck
                        TipoDato = "(is string)"
                    Case TipoCampo.ElencoUtenti
                        TipoDato = "(is string)"
                End Select
                If TipoDato <> "" Then
                    Elenco &= campo & TipoDato & ","
                End If
            Next

            ' Math.Max keeps the length at zero or more, so an empty Elenco gives "" instead of
            ' failing. Otherwise the final comma is removed.
            descrizione &= Mid(Elenco, 1, Math.Max(Len(Elenco) - 1, 0)) & vbCrLf

        Next

        ' The relationships section always says "Nothing". Together with the rule in IstruzioniAI
        ' against joining unlisted tables, this tells the model that no joins are described.
        descrizione &= "### relationships between database tables:" & vbCrLf
        descrizione &= "Nothing" & vbCrLf
        ' ConIstruzioni = False returns the bare schema text without the instruction wrapper.
        If ConIstruzioni Then
            Return IstruzioniAI(descrizione)
        Else
            Return descrizione
        End If

    End Function


    ''' <summary>
    ''' Returns one "table|field" entry per field whose param has CRIPTDATA set, with both parts
    ''' lowercased. For example, table "Clienti" with field "IBAN" gives "clienti|iban".
    ''' </summary>
    Public Function RecuperaCampiCriptati(ByRef Sistema As CSistema) As List(Of String)
        'recupera i campi criptati
        Dim dtc = Sistema.Tabella("SELECT * FROM so_fields WHERE [param] LIKE '%CRIPTDATA%'")
        Dim cmp As New List(Of String)
        For Each drc As DataRow In dtc.Rows

            Dim json As Dictionary(Of String, Object) = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(drc("param"))

            ' Both a numeric 1 and a boolean True count as set. Or evaluates both comparisons.
            If json("CRIPTDATA") = 1 Or json("CRIPTDATA") = True Then
                cmp.Add(drc("tablename").ToString.ToLower & "|" & drc("fieldname").ToString.ToLower)
            End If
        Next
        Return cmp
    End Function

    ''' <summary>
    ''' Runs CREATE INDEX only when the database type is Access or SQL Server, lowercasing the table
    ''' and column names. For any other type nothing is executed and True is returned. A False from
    ''' EseguiSQL or an exception returns False, and the exception case sets code E373.
    ''' </summary>
    Public Function CreaIndice(Sistema As CSistema, nomeindice As String, nometabella As String, nomecampo As String, ByVal errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            If Sistema.TipoDB = TipoDataBase.Access Then
                If Sistema.EseguiSQL("CREATE INDEX " & nomeindice & " ON " & LCase(nometabella) & " (" & LCase(nomecampo) & ")", errore, "87", True) = False Then Return False
            End If
            If Sistema.TipoDB = TipoDataBase.SQLServer Then
                If Sistema.EseguiSQL("CREATE INDEX " & nomeindice & " ON " & LCase(nometabella) & " (" & LCase(nomecampo) & ")", errore, "87", True) = False Then Return False
            End If
        Catch ex As Exception
            errore.CodiceErrore = "E373"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Builds a four-column table with one row per table group: the label (dati), the record count
    ''' (usato), the remaining allowance (liberi) and a CC code. It returns Nothing after setting
    ''' E373 if any step throws.
    ''' </summary>
    Public Function EstraiLimitiGratis(Sistema As CSistema, ByRef errore As CPocketSell.CErrore) As DataTable
        errore.Reset()

        Try

            Dim DTRet As New DataTable

            Dim Dato As New DataColumn
            Dato.ColumnName = "dati"
            Dato.DataType = System.Type.GetType("System.String")
            DTRet.Columns.Add(Dato)

            Dato = New DataColumn
            Dato.ColumnName = "usato"
            Dato.DataType = System.Type.GetType("System.Single")
            DTRet.Columns.Add(Dato)

            Dato = New DataColumn
            Dato.ColumnName = "liberi"
            Dato.DataType = System.Type.GetType("System.String")
            DTRet.Columns.Add(Dato)

            Dato = New DataColumn
            Dato.ColumnName = "CC"
            Dato.DataType = System.Type.GetType("System.Int32")
            DTRet.Columns.Add(Dato)

            Dim gruppo As String = ""
            Dim Etichetta As String = ""
            Dim Limite As Single = 0
            Dim elengruppi As New Dictionary(Of String, DatGruppi)
            Dim TabelleUsate As Boolean = False
            Dim DTT As DataTable = Sistema.Tabella("SELECT tablename,lgroup,tablelabel FROM so_tables WHERE eli=0")
            For Each drT As DataRow In DTT.Rows
                ' Only tables without the "so_" or "lo_" prefix are measured. Line tables are
                ' excluded below.
                If Mid(drT.Item("tablename"), 1, 3) <> "so_" And Mid(drT.Item("tablename"), 1, 3) <> "lo_" Then

                    TabelleUsate = True
                    'verifico se è una tabella di riga
                    If LCase(drT.Item("tablename")).ToString.Contains(LCase(NT.SuffissoRighe)) Then
                        ' A name counts as a line table only if it ends with SuffissoRighe,
                        ' compared without case. Mid takes the last Len(suffix) characters. For
                        ' example, with a 10-character name and a 2-character suffix, it starts at
                        ' position 9.
                        If Mid(LCase(drT.Item("tablename")), Len(drT.Item("tablename")) - Len(NT.SuffissoRighe) + 1) = LCase(NT.SuffissoRighe) Then
                            'tabella di riga
                            TabelleUsate = False
                        End If
                    End If
                    If TabelleUsate Then
                        gruppo = ""
                        Etichetta = ""
                        Limite = 0
                        ' A table with an lgroup joins that group, which uses the group name as
                        ' its label and the configured limit for that name, or 10 if none is set.
                        ' A table without a group forms its own group, labelled with tablelabel
                        ' and limited to 10.
                        If drT.Item("lgroup") <> "" Then
                            gruppo = drT.Item("lgroup")
                            Etichetta = gruppo
                            If Sistema.LimitiDati.TryGetValue(gruppo, Nothing) Then
                                Limite = CSng(NT.Sistema.LimitiDati(gruppo))
                            Else
                                Limite = 10
                            End If
                        Else
                            gruppo = drT.Item("tablename")
                            Etichetta = drT.Item("tablelabel")
                            Limite = 10
                        End If
                        ' The first table of a group creates the entry, with the label and limit
                        ' taken from that table. Later tables of the same group are only appended
                        ' to its table list.
                        If Not elengruppi.ContainsKey(gruppo) Then
                            'nuovo gruppo
                            Dim GG As New DatGruppi
                            GG.NomeGruppo = gruppo
                            GG.EtichettaGruppo = Etichetta
                            GG.Limite = Limite
                            GG.Tabelle.Add(drT.Item("tablename"))
                            elengruppi.Add(gruppo, GG)
                        Else
                            elengruppi(gruppo).Tabelle.Add(drT.Item("tablename"))
                        End If
                    End If
                End If
            Next
            '
            'verifica se ci sono gruppi da buttare
            Dim Chiavi As New List(Of String)(elengruppi.Keys)
            For Each chiave As String In Chiavi
                For Each tabella As String In elengruppi(chiave).Tabelle
                    If tabella <> "" Then
                        Dim DTusato As DataTable = Nothing
                        ' Both query forms return one row with the count of non-deleted records,
                        ' or no row when the table has none. The HAVING form is the one used for
                        ' Access.
                        If NT.Sistema.TipoDB = TipoDataBase.Access Then
                            DTusato = NT.Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & tabella & " GROUP BY eli HAVING eli=0")
                        Else
                            DTusato = NT.Sistema.Tabella("SELECT Count(gguid) AS CG, eli FROM " & tabella & " WHERE eli=0 GROUP BY eli")
                        End If


                        ' With no row, the group total is left unchanged, as if the table added
                        ' zero records.
                        If DTusato.Rows.Count = 0 Then
                            'tablella senza record
                            elengruppi(chiave).Usato = elengruppi(chiave).Usato + 0
                        Else
                            'calcolo utilizzo
                            elengruppi(chiave).Usato += DTusato.Rows(0).Item("CG")

                        End If

                    End If
                Next
                Dim DRG As DataRow = DTRet.NewRow
                DRG("dati") = elengruppi(chiave).EtichettaGruppo
                DRG("usato") = elengruppi(chiave).Usato
                ' liberi is the limit minus the count, stored in a string column. The comparisons
                ' below convert it back to a number. For example, with a limit of 10: 2 used gives
                ' 8 and CC 0, 7 used gives 3 and CC 4, and 12 used gives -2 and CC 1.
                DRG("liberi") = elengruppi(chiave).Limite - elengruppi(chiave).Usato
                DRG("CC") = 0
                If DRG("liberi") <= 0 Then
                    DRG("CC") = 1
                ElseIf DRG("liberi") <= 5 Then
                    DRG("CC") = 4
                End If

                DTRet.Rows.Add(DRG)
            Next

            Return DTRet

        Catch ex As Exception
            errore.CodiceErrore = "E373"
            errore.MessaggioErrore = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces *NUSER*, *NTID*, *NOW* and *LANG* in that order. *NOW* becomes the current date and
    ''' time formatted by Now.ToString with the current culture.
    ''' </summary>
    Public Function SostituizioneChiaviSpeciali(Sistema As CSistema, Stringa As String) As String
        Return Replace(Replace(Replace(Replace(Stringa, "*NUSER*", Sistema.NomeUtente), "*NTID*", NT.NTID.ToString), "*NOW*", Now.ToString), "*LANG*", NT.Lingua)
    End Function

    ''' <summary>
    ''' Expands a matching condition for a parent record found by gguid among non-deleted rows. It
    ''' returns "" for an empty template, for a missing parent, or after an exception, which is
    ''' recorded in Errore as E235.
    ''' </summary>
    Public Function CreaAbbinamenti(Sistema As CSistema, NomeTabellaPadre As String, GGUIDPadre As String, Abbinamento As String) As String

        Try

            If Abbinamento = "" Then Return ""
            'leggo la tabella riferimate per il campo di ricerca 
            Dim CondizionePrincipale As String = Abbinamento
            Dim DT As DataTable = Sistema.Tabella("SELECT * FROM " & NomeTabellaPadre & " WHERE gguid='" & Replace(GGUIDPadre, "'", "''") & "' AND eli=0")
            If DT.Rows.Count = 0 Then
                'nulla
                Return ""
            Else
                ' The parent's own values are resolved first through the DataRow overload. The
                ' token list below is taken from that partly resolved text.
                CondizionePrincipale = CreaAbbinamenti(Sistema, DT.Rows(0), CondizionePrincipale, True)

                'verifica se inserita fattura padre esistente
                Dim condindiretta As Boolean = False
                ' A token starting with "{" refers to a field of the record the parent was created
                ' from, located through the parent's tap table and gguidp key.
                Dim lstcmp As List(Of String) = NT.EstraiListaCondizioni(CondizionePrincipale)
                For Each cmp As String In lstcmp
                    If Mid(cmp, 1, 1) = "{" Then
                        condindiretta = True
                        Exit For
                    End If
                Next
                ' All three conditions must hold: a "{" token exists, and both gguidp and tap are
                ' non-empty. Otherwise "{" tokens stay in the text.
                If condindiretta And DT.Rows(0).Item("gguidp") <> "" And DT.Rows(0).Item("tap") <> "" Then
                    'estraggo la tabella già inserita
                    Dim DTP As DataTable = Sistema.Tabella("SELECT * FROM " & DT.Rows(0).Item("tap") & " WHERE gguid='" & Replace(DT.Rows(0).Item("gguidp").ToString, "'", "''") & "' AND eli=0")
                    If DTP.Rows.Count > 0 Then
                        'sostituisco i valori
                        Dim percampo As String = ""
                        For Each cmp As String In lstcmp
                            If Mid(cmp, 1, 1) = "{" Then
                                ' Removes the braces to get the column name. For example,
                                ' "{numero}" gives "numero". The column's type and value are then
                                ' passed to the string conversion.
                                percampo = Mid(cmp, 2, Len(cmp) - 2)
                                CondizionePrincipale = Replace(CondizionePrincipale, cmp, DB.ConvertiValoreRigaInStringa(Sistema, DTP.Rows(0).Table.Columns.Item(percampo), DTP.Rows(0).Item(percampo), True))
                            End If
                        Next

                    End If
                End If
                'trsaformo il testo
                CondizionePrincipale = SostituizioneChiaviSpeciali(Sistema, CondizionePrincipale)
                Return CondizionePrincipale

            End If

        Catch ex As Exception
            Errore.Reset()
            Errore.CodiceErrore = "E235"
            Errore.MessaggioErrore = ex.Message
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Expands a condition against an open detail. A "[field]" token becomes that field's current
    ''' value as text. A "$name" token becomes the matching entry in DB.Costanti, looked up with the
    ''' whole token including "$", or otherwise the value of NT.CPARAMETRO. Other tokens are left as
    ''' they are, and the special keys are replaced last.
    ''' </summary>
    Public Function CreaAbbinamenti(Sistema As CSistema, Dettaglio As IDettaglio, Abbinamento As String) As String
        Try
            If Abbinamento = "" Then Return ""

            'leggo la tabella riferimate per il campo di ricerca 
            Dim CondizionePrincipale As String = Abbinamento
            Dim lstcmp As List(Of String) = NT.EstraiListaCondizioni(Abbinamento)
            Dim cmp As String = ""
            Dim tipo As String = ""
            For Each cond As String In lstcmp
                tipo = Mid(cond, 1, 1)
                If tipo = "$" Then
                    ' A "$" token has no closing mark, so only its first character is dropped. A
                    ' bracketed token loses both ends, so "[cliente]" gives "cliente".
                    cmp = Mid(cond, 2, Len(cond) - 1)
                Else
                    cmp = Mid(cond, 2, Len(cond) - 2)
                End If

                If tipo = "[" Then
                    'campo
                    CondizionePrincipale = Replace(CondizionePrincipale, cond, DB.ConvertiValoreCampoInStringa(Sistema, Dettaglio.ElencoCampi(cmp), Dettaglio.ElencoCampi(cmp)(False), True))
                ElseIf tipo = "$" Then
                    If DB.Costanti.ContainsKey(cond) Then
                        CondizionePrincipale = Replace(CondizionePrincipale, cond, DB.Costanti(cond))
                    Else
                        CondizionePrincipale = Replace(CondizionePrincipale, cond, NT.CPARAMETRO(cond))
                    End If
                End If
            Next

            CondizionePrincipale = SostituizioneChiaviSpeciali(Sistema, CondizionePrincipale)

            Return CondizionePrincipale

        Catch ex As Exception
            ' On failure Errore is reset, set to E236 with the exception message, and the method
            ' returns "".
            Errore.Reset()
            Errore.CodiceErrore = "E236"
            Errore.MessaggioErrore = ex.Message
        End Try
        Return ""
    End Function

End Class
