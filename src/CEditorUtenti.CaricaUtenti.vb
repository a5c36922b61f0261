Imports System.ComponentModel
Imports DevExpress.Utils.Animation
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraPrinting.Native.Json
Imports Microsoft.SqlServer.Server
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore

#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Disable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
Partial Class CEditorUtenti
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Fills the user grid. The columns are built once; the data is rebuilt on every call. It
    ''' returns False when a column can't be added or anything throws. errore is reset first, so a
    ''' True result leaves it clear.
    ''' </summary>
    Public Function CaricaUtenti(ByRef errore As CPocketSell.CErrore) As Boolean

        errore.Reset()
        Try
            ' The grid setup runs only while the view has no columns, so a reload refreshes the
            ' rows without adding the columns twice.
            If (CTabella1.VistaGriglia.Columns.Count = 0) Then
                'Setup Griglie
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnMoving = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowColumnResizing = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowFilter = False
                CTabella1.VistaGriglia.OptionsCustomization.AllowSort = False
                If (NT.Sistema.OpzioniAdmin = False) Then
                    CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = False
                    CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = False
                Else
                    CTabella1.VisualizzaBottone(CTabella.TipoBottone.Aggiungi) = True
                    CTabella1.VisualizzaBottone(CTabella.TipoBottone.Elimina) = True
                End If
                CTabella1(CTabella.TipoBottone.Aggiungi) = True
                CTabella1(CTabella.TipoBottone.Elimina) = True
                CTabella1.SelezioneMultipla = False

                ' The extra buttons are told apart by their keys "PASSWORD", "INVITO" and
                ' "ESPORTATABELLA". The invite button exists only when NT.Sistema.Cloud is set.
                CTabella1.AggiungiBottone(NT.TR("CHANGEPASSWORD"), "PASSWORD", My.Resources.Resources.chiave16)
                If (NT.Sistema.Cloud = True) Then CTabella1.AggiungiBottone(NT.TR("POSTINVITATION"), "INVITO", My.Resources.Resources.mail10)
                CTabella1.AggiungiBottone(NT.TR("EXPORTTABLE"), "ESPORTATABELLA", My.Resources.Resources.esporta16)
                CTabella1.VisualizzaBottoniSettaggi = True
                CTabella1.VisualizzaBottoneTabella = False
                CTabella1.VisualizzaBottoneGuida = True

                Dim colExp As GridColumn
                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "username", NT.TR("USERNAME"), 250, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.OptionsColumn.FixedWidth = True
                colExp.ToolTip = ""

                ' The category and permission columns are added only for OpzioniAdmin users. The
                ' grid shows columns in the order they are added here.
                If NT.Sistema.OpzioniAdmin = True Then
                    colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.CategorieUtenti, "tcategorie", NT.TR("CATEGORY"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If (IsNothing(colExp)) Then Return False
                    colExp.ToolTip = ""
                    colExp.OptionsColumn.FixedWidth = True
                    colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "opzioni_base", NT.TR("OPTIONBASE"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If (IsNothing(colExp)) Then Return False
                    colExp.OptionsColumn.FixedWidth = True
                    colExp.ToolTip = ""
                    colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "opzioni_admin", NT.TR("OPTIONADMIN"), 70, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If (IsNothing(colExp)) Then Return False
                    colExp.OptionsColumn.FixedWidth = True
                    ' The admin and easy option columns are created for admins but shown only when
                    ' OpzioniTotali is set.
                    colExp.Visible = OpzioniTotali
                    colExp.ToolTip = ""
                    colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "opzioni_easy", NT.TR("OPTIONEASY"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                    If (IsNothing(colExp)) Then Return False
                    colExp.OptionsColumn.FixedWidth = True
                    colExp.Visible = OpzioniTotali
                    colExp.ToolTip = ""
                End If

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.NumeroIntero, "id", "ID", 50, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), False, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.OptionsColumn.FixedWidth = True
                colExp.ToolTip = ""

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "email_utente", NT.TR("MAIL"), 250, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.ToolTip = ""

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "nome_utente", NT.TR("PERSONNAME"), 250, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.ToolTip = ""

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Testo, "iniziali_utente", NT.TR("INITIALS"), 100, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.ToolTip = ""

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Colore, "colore", NT.TR("USERCOLOR"), 150, NT.ColoreTestoColonna, NT.ColoreSfondoColonna), True, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.OptionsColumn.FixedWidth = True
                colExp.ToolTip = ""

                colExp = DB.AggiungiColonnaGriglia(NT.Sistema, CTabella1.VistaGriglia, CTabella1, New CDati.CCampo(CDati.TipoCampo.Check, "usercloud", NT.TR("CLOUD"), 50, NT.ColoreTestoColonna, NT.ColoreDisattivatoCampo), False, errore, False)
                If (IsNothing(colExp)) Then Return False
                colExp.OptionsColumn.FixedWidth = True
                colExp.ToolTip = ""

            End If

            Dim TabDati As DataTable
            ' Administrators load every row with eli=0. Other users load only the row whose id
            ' matches their own IDUtente.
            If (NT.Sistema.OpzioniAdmin = True) Then
                TabDati = NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 ORDER BY ind")
            Else
                TabDati = NT.Sistema.Tabella("SELECT * FROM so_localusers WHERE eli=0 and id=" & NT.Sistema.IDUtente & " ORDER BY ind")
            End If

            ' These columns are not in the query result. They are filled row by row below, and
            ' their names must match the field names given to AggiungiColonnaGriglia above.
            Dim col_tc As New DataColumn
            col_tc.ColumnName = "tcategorie"
            col_tc.DataType = System.Type.GetType("System.String")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "email_utente"
            col_tc.DataType = System.Type.GetType("System.String")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "nome_utente"
            col_tc.DataType = System.Type.GetType("System.String")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "iniziali_utente"
            col_tc.DataType = System.Type.GetType("System.String")
            TabDati.Columns.Add(col_tc)


            col_tc = New DataColumn
            col_tc.ColumnName = "opzioni_base"
            col_tc.DataType = System.Type.GetType("System.Int32")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "opzioni_admin"
            col_tc.DataType = System.Type.GetType("System.Int32")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "opzioni_easy"
            col_tc.DataType = System.Type.GetType("System.Int32")
            TabDati.Columns.Add(col_tc)

            col_tc = New DataColumn
            col_tc.ColumnName = "colore"
            col_tc.DataType = System.Type.GetType("System.Int32")
            TabDati.Columns.Add(col_tc)

            ' Delete removes a row outright when its state is Added, which would break the For
            ' Each. So the scan restarts after each delete and skips rows already marked Deleted,
            ' until a full pass deletes nothing.
            If NT.Sistema.OpzioniAdmin = False Then
                Dim rimosso As Boolean = True
                While rimosso = True
                    rimosso = False
                    For Each rex As DataRow In TabDati.Rows
                        If rex.RowState <> DataRowState.Deleted Then
                            If rex("id") <> NT.Sistema.IDUtente Then
                                rex.Delete()
                                rimosso = True
                                Exit For
                            End If
                        End If
                    Next
                End While
            End If

            ' Reading a field of a Deleted row throws, so those rows are skipped.
            For Each dsc As DataRow In TabDati.Rows
                If dsc.RowState <> DataRowState.Deleted Then
                    ' An empty username is shown as "*****". The so_users lookup below then
                    ' searches for that text.
                    If dsc("username") = "" Then dsc("username") = "*****"
                    If NT.SuperU Then
                        dsc("username") = dsc("username")
                    End If

                    ' These defaults stay in place when param holds no usable JSON and so_users
                    ' has no match.
                    dsc("opzioni_easy") = 0
                    dsc("iniziali_utente") = ""
                    dsc("nome_utente") = ""
                    dsc("opzioni_base") = 0
                    dsc("opzioni_admin") = 0
                    Dim trovato As Boolean = False
                    Try
                        Dim obj As Newtonsoft.Json.Linq.JObject = Nothing
                        ' A param that fails to parse leaves obj as Nothing and falls through to
                        ' the so_users lookup.
                        Try
                            obj = JsonConvert.DeserializeObject(Of JObject)(dsc("param"))
                        Catch ex As Exception
                        End Try

                        If Not IsNothing(obj) Then
                            Dim testtoken As Newtonsoft.Json.Linq.JToken
                            ' Finding any one of these keys counts as found. Keys that are missing
                            ' keep their defaults.
                            If obj.TryGetValue("easy", testtoken) Then
                                dsc("opzioni_easy") = CInt(obj("easy"))
                                trovato = True
                            End If
                            If obj.TryGetValue("display_name", testtoken) Then
                                dsc("nome_utente") = CStr(obj("display_name"))
                                trovato = True
                            End If
                            If obj.TryGetValue("initials", testtoken) Then
                                dsc("iniziali_utente") = CStr(obj("initials"))
                                trovato = True
                            End If
                            If obj.TryGetValue("is_user", testtoken) Then
                                dsc("opzioni_base") = CInt(obj("is_user"))
                                trovato = True
                            End If
                            If obj.TryGetValue("is_admin", testtoken) Then
                                dsc("opzioni_admin") = CInt(obj("is_admin"))
                                trovato = True
                            End If
                        End If
                        ' This lookup matches so_users by username, with single quotes doubled
                        ' inside the SQL literal.
                        If trovato = False Then
                            Dim tparam As DataTable = NT.Sistema.Tabella("SELECT [param] FROM so_users WHERE username='" & Replace(dsc("username").ToString(), "'", "''") & "'")
                            If tparam.Rows.Count > 0 Then
                                Dim objUtente As Newtonsoft.Json.Linq.JObject = JsonConvert.DeserializeObject(Of JObject)(tparam.Rows(0)("param"))
                                Dim testtoken As Newtonsoft.Json.Linq.JToken
                                ' Here "easy" alone does not count as found. A match holding only
                                ' "easy" still lets optionsbase and optionsadmin override the two
                                ' option flags below.
                                If objUtente.TryGetValue("easy", testtoken) Then
                                    dsc("opzioni_easy") = CInt(objUtente("easy"))
                                End If
                                If objUtente.TryGetValue("is_user", testtoken) Then
                                    dsc("opzioni_base") = CInt(objUtente("is_user"))
                                    trovato = True
                                End If
                                If objUtente.TryGetValue("is_admin", testtoken) Then
                                    dsc("opzioni_admin") = CInt(objUtente("is_admin"))
                                    trovato = True
                                End If
                                If objUtente.TryGetValue("display_name", testtoken) Then
                                    dsc("nome_utente") = CStr(objUtente("display_name"))
                                    trovato = True
                                End If
                                If objUtente.TryGetValue("initials", testtoken) Then
                                    dsc("iniziali_utente") = CStr(objUtente("initials"))
                                    trovato = True
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' The categories value is turned into display text for the category column.
                    dsc("tcategorie") = DB.GeneraStringaCategorieUtenti(NT.Sistema, dsc("categories"))
                    ' gguidp is cleared on every row that is shown.
                    dsc("gguidp") = ""
                    ' When neither JSON source held a recognised key, the option flags come from
                    ' the optionsbase and optionsadmin columns.
                    If trovato = False Then
                        dsc("opzioni_base") = dsc("optionsbase")
                        dsc("opzioni_admin") = dsc("optionsadmin")
                    End If
                    dsc("email_utente") = ""
                    dsc("colore") = -1

                    ' E-mail and colour always come from the usermail and color columns, whatever
                    ' the JSON holds.
                    dsc("email_utente") = dsc("usermail")
                    dsc("colore") = dsc("color")
                    ' An admin row always shows both option flags as 1, overriding the JSON and
                    ' the table columns.
                    If dsc("admin") = 1 Then
                        dsc("opzioni_base") = 1
                        dsc("opzioni_admin") = 1
                    End If
                End If
            Next
            ' Rows.Remove takes the row out of the collection being walked, so the loop stops at
            ' the first admin row. Only one admin row is removed.
            If NT.Sistema.Amministratore = False Then
                For Each drt As DataRow In TabDati.Rows
                    If drt("admin") = 1 Then
                        TabDati.Rows.Remove(drt)
                        Exit For
                    End If
                Next
            End If

            ' The row style reads the "admin" column, so that column must stay in TabDati.
            RemoveHandler CTabella1.StileRiga, AddressOf StileRiga
            AddHandler CTabella1.StileRiga, AddressOf StileRiga
            CTabella1.TabellaDati = TabDati
            ' Non-admins get layout rows 1 and 2 collapsed to zero height. Admins get 70 and 50.
            If NT.Sistema.OpzioniAdmin = False Then
                Me.TableLayoutPanel1.RowStyles(1).Height = 0
                Me.TableLayoutPanel1.RowStyles(2).Height = 0
            Else
                Me.TableLayoutPanel1.RowStyles(1).Height = 70
                Me.TableLayoutPanel1.RowStyles(2).Height = 50
            End If

            ' The permission nodes are loaded first and then brought up to date.
            CaricaNodiPermessi()
            AggiornaNodiPermessi()
        Catch ex As Exception
            ' Any exception is reported as E214 with its message, and the method returns False.
            errore.CodiceErrore = "E214"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try
        Return True

    End Function


    ''' <summary>
    ''' Paints admin rows aquamarine. GetDataRow gives Nothing for handles that have no data row
    ''' behind them, so those rows are left unstyled.
    ''' </summary>
    Public Sub StileRiga(Tabella As CTabella, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs)
        Dim drw As DataRow = CTabella1.VistaGriglia.GetDataRow(e.RowHandle)
        If Not IsNothing(drw) Then
            If drw("admin") = 1 Then
                e.Appearance.BackColor = Color.Aquamarine
            End If
        End If
    End Sub

End Class
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
#Enable Warning BC42105 ' Function non ha tutti i percorsi di codice che restituiscono un valore
