Partial Friend Class CTabella
    Inherits System.Windows.Forms.UserControl

    'Layout: margini (righe 0/4, colonne 0/2), bottoni (riga 1), griglia (riga 2), codice a barre (riga 3).
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.PannelloBottoni = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.BottoniSecondari = New DevExpress.XtraBars.Docking2010.WindowsUIButtonPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Griglia = New DevExpress.XtraGrid.GridControl()
        Me.VistaGriglia = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.TextEdit1 = New DevExpress.XtraEditors.ButtonEdit()
        Me.buttonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Immagini = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.Griglia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VistaGriglia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        'Bottoni: il Tag e' il valore di TipoBottone (PannelloBottoni) o 0/1/2 (tabella, guida, video)
        For Each t As TipoBottone In {TipoBottone.Aggiungi, TipoBottone.Elimina, TipoBottone.Su, TipoBottone.Giu, TipoBottone.SelezionaTutto,
                TipoBottone.Modificatori, TipoBottone.Commenti, TipoBottone.Script, TipoBottone.Tools, TipoBottone.Promemoria, TipoBottone.DettaglioRecord}
            Dim b As New DevExpress.XtraBars.Docking2010.WindowsUIButton()
            b.Caption = Choose(t, "+", "-", "v", "^", "", "*", "M", "C", "f(x)", "T", "!", "=")
            b.Tag = CInt(t)
            b.UseCaption = True
            Me.PannelloBottoni.Buttons.Add(b)
        Next
        For i As Integer = 0 To 2
            Dim b As New DevExpress.XtraBars.Docking2010.WindowsUIButton()
            b.Caption = Choose(i + 1, "=", "?", ">")
            b.Tag = i
            b.UseCaption = True
            Me.BottoniSecondari.Buttons.Add(b)
        Next
        Me.PannelloBottoni.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PannelloBottoni.Name = "PannelloBottoni"
        Me.BottoniSecondari.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BottoniSecondari.Name = "BottoniSecondari"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.PannelloBottoni, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.BottoniSecondari, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'Griglia
        '
        Me.Griglia.MainView = Me.VistaGriglia
        Me.Griglia.Name = "Griglia"
        Me.Griglia.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.VistaGriglia})
        Me.Griglia.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VistaGriglia.GridControl = Me.Griglia
        Me.VistaGriglia.Name = "VistaGriglia"
        Me.Label1.Visible = False
        Me.Label1.Name = "Label1"
        Me.Panel1.Controls.Add(Me.Griglia)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        '
        'TextEdit1 (lettura codice a barre)
        '
        Me.TextEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Ellipsis)})
        Me.TextEdit1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextEdit1.Name = "TextEdit1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TextEdit1, 1, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'CTabella
        '
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CTabella"
        Me.Size = New System.Drawing.Size(600, 400)
        CType(Me.Griglia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VistaGriglia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
