' Shows the user categories of so_categories in an editable grid and saves the rows the user
' changes. CaricaCategorieUtenti must run first: it binds the DataTable, with its added base
' columns, that the edit handler and Salva read back from Griglia.DataSource. Each cell edit marks
' its row with NN and raises the MODATT flag. Salva rejects duplicate names, writes only the
' marked rows, then reloads the categories through MMain.DB.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Windows.Forms.Control

Friend Class CEditorCategorieUtenti
    Implements IOpzioni

    ''' <summary>
    ''' Set by any cell edit and cleared only at the end of a successful Salva, so a failed save
    ''' leaves the editor flagged as modified.
    ''' </summary>
    Private _MODATT As Boolean = False
    Public ReadOnly Property MODATT As Boolean Implements IOpzioni.MODATT
        Get
            Return _MODATT
        End Get
    End Property


#Region "INIZIALIZZAZIONE"
    Public Sub New()
        InitializeComponent()
        Griglia.LookAndFeel.SkinName = MMain.SkinTabella
        VistaGriglia.Appearance.SelectedRow.Options.UseBackColor = True
        VistaGriglia.Appearance.SelectedRow.BackColor = Color.IndianRed

        Me.BackColor = MMain.NT.ColoreSfondo
        GridColumn1.Caption = MMain.NT.TR("NAMCATEGORY")

    End Sub

#End Region

    Public Function CaricaCategorieUtenti(ByRef errore As CPocketSell.CErrore) As Boolean
        errore.Reset()
        Try
            ' permesso della gestione delle categorie utenti

            Dim t As DataTable = Nothing
            ' A superuser gets every category with bitwiseindex above 0, while other users get
            ' only those above 8. A category with bitwiseindex 5 therefore appears only to the
            ' superuser.
            If MMain.NT.SuperU Then
                'LE PERMISSION NUMBER DEL SISTEMA SONO GESTITI SOLO DALL'ADMIN, NON DALL'UTENTE FINALE
                'SONO INCLUSE TUTTE NELLA CATEGORIA SYSTEM
                'PER CUI NELLA LISTA DELLE CATEGORIE PER L'UTENTE FINALE, QUESTA NON DEVE ANDARE VISUALIZZATA,
                'QUINDI SOLO IL SUPERUTENTE PUO' GESTIRE TALI CATEGORIE

                t = MMain.NT.Sistema.Tabella("SELECT * FROM so_categories WHERE bitwiseindex > 0  ORDER BY bitwiseindex")    'tolti identificativi automatici
            Else
                t = MMain.NT.Sistema.Tabella("SELECT * FROM so_categories WHERE bitwiseindex > 8  ORDER BY bitwiseindex")
            End If

            'CREO LE COLONNE BASE TID UT CC NN MN
            MMain.DB.CreaColonneBase(t)

            ' The rebind sits between BeginDataUpdate and EndDataUpdate, so the view refreshes
            ' once rather than on every intermediate change.
            VistaGriglia.BeginDataUpdate()
            Me.Griglia.DataSource = t
            VistaGriglia.EndDataUpdate()
        Catch ex As Exception
            errore.CodiceErrore = "E191"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

    Private Sub VistaGriglia_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles VistaGriglia.CellValueChanged
        ' The edited cell belongs to the focused row, and setting NN on that row is what makes
        ' Salva write it.
        Dim riga As DataRow = VistaGriglia.GetDataRow(VistaGriglia.FocusedRowHandle)
        If IsNothing(riga) = False Then
            riga("NN") = True
            _MODATT = True
        End If
    End Sub

    Public Function Salva(ByRef errore As CPocketSell.CErrore) As Boolean Implements IOpzioni.Salva
        errore.Reset()
        Try
            ' Closes and posts the active editor so a value still being typed reaches the
            ' DataTable before the checks run.
            VistaGriglia.CloseEditor()
            VistaGriglia.PostEditor()
            Dim t As DataTable = Griglia.DataSource

            'controllo sui nomi
            For Each r1 As DataRow In t.Rows
                ' Compares each live row with every other row on the trimmed name and ignores
                ' blank names. For example, "Bar" and " Bar " count as the same name, and the
                ' check stops at the first clash.
                If r1.RowState <> DataRowState.Deleted Then
                    For Each r2 As DataRow In t.Rows
                        If r1.Equals(r2) = False Then
                            If Trim(r1("categoryname")) <> "" And Trim(r1("categoryname")) = Trim(r2("categoryname")) Then
                                errore.MessaggioErrore = MMain.NT.TR("NOSAMENAMCATUSER")
                                Return False
                            End If
                        End If
                    Next
                End If
            Next

            For Each r As DataRow In t.Rows
                If r.RowState <> DataRowState.Deleted Then
                    ' Each marked row is stamped with tid and ut before it is written. NN is then
                    ' cleared and CC set to 0, so a later save skips the row. A failure returns at
                    ' once, and rows already written stay saved.
                    If r("NN") = True Then
                        r("tid") = MMain.NT.NTID
                        r("ut") = MMain.NT.Sistema.NomeUtente
                        If MMain.DB.SalvaDatiRiga("so_categories", r, MMain.NT.Sistema, errore, Nothing, False) = False Then Return False
                        r("NN") = False
                        r("CC") = 0
                    End If
                End If
            Next

            ' Reloads the categories after saving, so the rest of the program sees the new names.
            If MMain.DB.CaricaCategorieUtenti(MMain.NT.Sistema, errore) = False Then Return False

            _MODATT = False
        Catch ex As Exception
            errore.CodiceErrore = "E192"
            errore.MessaggioErrore = ex.Message
            Return False
        End Try

        Return True
    End Function

#Region "COLORI GRIGLIA"

    Private Sub VistaGriglia_RowCellStyle(ByVal sender As Object,
                                      ByVal e As RowCellStyleEventArgs) Handles VistaGriglia.RowCellStyle
        Try
            ' Gives the grid's filter row its own background colour.
            If VistaGriglia.IsFilterRow(e.RowHandle) = True Then
                e.Appearance.BackColor = MMain.NT.ColoreFiltro
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
