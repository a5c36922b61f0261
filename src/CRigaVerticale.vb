' Adapts one editor row of a DevExpress vertical grid to the IControlloCampo field contract, so a
' row can be driven like a stand-alone field control. Almost every member reads or writes the
' wrapped EditorRow, which means Riga has to be assigned before anything else is used. Position
' and size members are inert because the grid lays out its rows. ValoreCampo converts incoming
' values according to Campo.TipoCampo: check fields become 0 or 1, list and tree values are
' wrapped with a translated description, and comma lists are translated item by item. It also
' resets the row's background on every assignment.
Imports System.Drawing
Imports DevExpress.XtraBars.Docking2010.Views
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraTab
Imports DevExpress.XtraVerticalGrid.Rows
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel

Class CRigaVerticale
    Implements IControlloCampo

    Public listavalori As List(Of CDati.CValoriElenco)

    Private _PaginaTab As DevExpress.XtraTab.XtraTabPage = Nothing

    Public Property PaginaTab() As DevExpress.XtraTab.XtraTabPage Implements IControlloCampo.PaginaTab
        Get
            Return _PaginaTab
        End Get
        Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
            _PaginaTab = value
        End Set
    End Property

    Public Sub ImpostaFocus() Implements IControlloCampo.ImpostaFocus

    End Sub

    Public Griglia As DevExpress.XtraVerticalGrid.VGridControl

    ''' <summary>
    ''' Most properties dereference _Riga without a check, so a NullReferenceException follows if
    ''' they are used before Riga is assigned.
    ''' </summary>
    Private _Riga As DevExpress.XtraVerticalGrid.Rows.EditorRow = Nothing

    Public Property Riga() As DevExpress.XtraVerticalGrid.Rows.EditorRow
        Get
            Return _Riga
        End Get
        Set(ByVal value As DevExpress.XtraVerticalGrid.Rows.EditorRow)
            _Riga = value
        End Set
    End Property

#Region "IControllo"

    ''' <summary>
    ''' The grid owns row layout, so AltezzaControllo, AnchorC, DockC, HeightC, LeftC, TopC, WidthC
    ''' and Margini return zero or None values and discard assignments.
    ''' </summary>
    Public Property AltezzaControllo() As Integer Implements IControlloCampo.AltezzaControllo
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property AnchorC() As AnchorStyles Implements IControlloCampo.AnchorC
        Get
            Return AnchorStyles.None
        End Get
        Set(ByVal value As AnchorStyles)
        End Set
    End Property


    Private _Bloccato As Boolean = False
    Public Property Bloccato() As Boolean Implements IControlloCampo.Bloccato
        Get
            Return _Bloccato
        End Get
        Set(ByVal value As Boolean)
            _Bloccato = value
        End Set
    End Property

    Private _Campo As CDati.CCampoControllo
    Public Property Campo() As CDati.CCampoControllo Implements IControlloCampo.Campo
        Get
            Return _Campo
        End Get
        Set(ByVal value As CDati.CCampoControllo)
            _Campo = value
        End Set
    End Property

    Private _Cella As CCella = Nothing

    Public Property Cella() As CCella Implements IControlloCampo.Cella
        Get
            Return _Cella
        End Get
        Set(ByVal value As CCella)
            _Cella = value
        End Set
    End Property


    Private _Chiave As String = ""
    Public Property Chiave() As String Implements IControlloCampo.Chiave
        Get
            Return _Chiave
        End Get
        Set(ByVal value As String)
            _Chiave = value
        End Set
    End Property

    Private _ColoreBordo As Color = MMain.NT.ColoreBordoControllo
    Public Property ColoreBordo() As Color Implements IControlloCampo.ColoreBordo
        Get
            Return _ColoreBordo
        End Get
        Set(ByVal value As Color)
            _ColoreBordo = value
        End Set
    End Property

    ''' <summary>
    ''' Turning on UseForeColor is needed for the row appearance's ForeColor to take effect.
    ''' ColoreSfondoCampo does the same with UseBackColor for the background.
    ''' </summary>
    Public Property ColoreCampo() As Color Implements IControlloCampo.ColoreCampo
        Get
            Return _Riga.Appearance.ForeColor
        End Get
        Set(ByVal value As Color)
            _Riga.Appearance.Options.UseForeColor = True
            _Riga.Appearance.ForeColor = value
        End Set
    End Property

    Public Property ColoreEtichetta() As Color Implements IControlloCampo.ColoreEtichetta
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)

        End Set
    End Property

    Public Property ColoreSfondoCampo() As Color Implements IControlloCampo.ColoreSfondoCampo
        Get
            Return _Riga.Appearance.BackColor
        End Get
        Set(ByVal value As Color)
            _Riga.Appearance.Options.UseBackColor = True
            _Riga.Appearance.BackColor = value
        End Set
    End Property

    Private _ContenitoreScroll As DevExpress.XtraEditors.XtraScrollableControl = Nothing

    Public Property ContenitoreScroll() As DevExpress.XtraEditors.XtraScrollableControl Implements IControlloCampo.ContenitoreScroll
        Get
            Return _ContenitoreScroll
        End Get
        Set(ByVal value As DevExpress.XtraEditors.XtraScrollableControl)
            _ContenitoreScroll = value
        End Set
    End Property

    Private _Dettaglio As IDettaglio = Nothing
    Public Property Dettaglio() As IDettaglio Implements IControlloCampo.Dettaglio
        Get
            Return _Dettaglio
        End Get
        Set(ByVal value As IDettaglio)
            _Dettaglio = value
        End Set
    End Property

    Public Property DockC() As DockStyle Implements IControlloCampo.DockC
        Get
            Return DockStyle.None
        End Get
        Set(ByVal value As DockStyle)

        End Set
    End Property

    ''' <summary>
    ''' Starts from the row's AllowFocus flag, but when the row has an editor, that editor's
    ''' ReadOnly state decides instead. For example, AllowFocus True with RowEdit.ReadOnly True
    ''' returns False.
    ''' </summary>
    Public Property Editabile() As Boolean Implements IControlloCampo.Editabile
        Get



            Dim valore As Boolean = _Riga.OptionsRow.AllowFocus
            If Not IsNothing(_Riga.Properties.RowEdit) Then
                valore = Not _Riga.Properties.RowEdit.ReadOnly

            End If
            Return valore
        End Get
        Set(ByVal value As Boolean)

            ' Focus and the editor's ReadOnly flag are switched together, so the getter above
            ' reads back the value just set.
            _Riga.OptionsRow.AllowFocus = value


            If Not IsNothing(_Riga.Properties.RowEdit) Then
                _Riga.Properties.RowEdit.ReadOnly = Not value
            End If

            ' Greys the row only when it still has the standard MMain.NT.ColoreSfondoCampo
            ' background, which keeps a custom colour from a CDS style. Enabling again does not
            ' bring back the standard colour. ValoreCampo resets the background on each
            ' assignment, so Editabile(False) should come after the value is set.
            If Not value And _Riga.Appearance.BackColor = MMain.NT.ColoreSfondoCampo Then
                _Riga.Appearance.Options.UseBackColor = True
                _Riga.Appearance.BackColor = MMain.NT.ColoreDisattivatoCampo
            End If

        End Set
    End Property

    Private _ElencoCampi As New Dictionary(Of String, CDati.CCampoControllo)

    Public Property ElencoCampi() As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo) Implements IControlloCampo.ElencoCampi
        Get
            Return _ElencoCampi
        End Get
        Set(ByVal value As System.Collections.Generic.Dictionary(Of String, CDati.CCampoControllo))
            _ElencoCampi = value
        End Set
    End Property

    Private _Etichetta As String = ""

    Public Property Etichetta() As String Implements IControlloCampo.Etichetta
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)

            ' The "*" for mandatory fields is added at assignment time, so Obbligatorio must be
            ' set first. The getter returns the text with the marker, untrimmed.
            _Etichetta = value
            If _Obbligatorio Then
                _Etichetta &= "*"
            End If
            _Riga.Properties.Caption = _Etichetta
        End Set
    End Property

    ''' <summary>
    ''' FontCampo and FontEtichetta share the single Appearance.Font of the row, so setting either
    ''' one changes both.
    ''' </summary>
    Public Property FontCampo() As Font Implements IControlloCampo.FontCampo
        Get
            Return _Riga.Appearance.Font
        End Get
        Set(ByVal value As Font)
            _Riga.Appearance.Font = value
        End Set
    End Property

    Public Property FontEtichetta() As Font Implements IControlloCampo.FontEtichetta
        Get
            Return _Riga.Appearance.Font
        End Get
        Set(ByVal value As Font)
            _Riga.Appearance.Font = value
        End Set
    End Property

    Public Property HeightC() As Integer Implements IControlloCampo.HeightC
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property LeftC() As Integer Implements IControlloCampo.LeftC
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    Public Property Margini() As Padding Implements IControlloCampo.Margini
        Get
            Return New Padding(0)
        End Get
        Set(ByVal value As Padding)
        End Set
    End Property

    Private _Obbligatorio As Boolean = False
    Public Property Obbligatorio() As Boolean Implements IControlloCampo.Obbligatorio
        Get
            Return _Obbligatorio
        End Get
        Set(ByVal value As Boolean)
            _Obbligatorio = value
        End Set
    End Property

    Public Event CambioValore As IControlloCampo.CambioValoreEventHandler Implements IControlloCampo.CambioValore


    Public Event CampoLasciato As IControlloCampo.CampoLasciatoEventHandler Implements IControlloCampo.CampoLasciato


    Public Property TopC() As Integer Implements IControlloCampo.TopC
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Only list (Elenco) fields are unwrapped, by reading the late-bound valore member of the
    ''' stored CValoriElenco. Every other type, tree fields included, returns the row value as
    ''' stored, so a tree field hands back the CValoriElenco object itself.
    ''' </summary>
    Public Property ValoreCampo(ByVal BloccoMODATT As Boolean) As Object Implements IControlloCampo.ValoreCampo
        Get
            If Me.Campo.TipoCampo = CDati.TipoCampo.Elenco Then

                Return Me._Riga.Properties.Value.valore
            Else
                Return Me._Riga.Properties.Value
            End If

        End Get
        Set(ByVal value As Object)
            ' Each assignment first resets the background, to the CDS style colour when the field
            ' has one and otherwise to MMain.NT.ColoreSfondoCampo. Any greying done earlier by
            ' Editabile is lost at this point.
            If Campo.Stile.ContainsKey("CDS") Then
                _Riga.Appearance.BackColor = MMain.NT.COLORE(Me.Campo.Stile("CDS"))
            Else
                _Riga.Appearance.BackColor = MMain.NT.ColoreSfondoCampo
            End If

            ' Check fields reduce any value to 0 or 1: 0 stays 0, and anything else, such as 5,
            ' becomes 1.
            If Campo.TipoCampo = CDati.TipoCampo.Check Then
                If value = 0 Then
                    _Riga.Properties.Value = 0

                Else
                    _Riga.Properties.Value = 1

                End If

                ' Pushes the new value into the grid cell for record 0 unless BloccaRicalcolo is
                ' set. A set flag suppresses this single push and is then cleared. Because the
                ' flag starts True, the first check assignment after construction never reaches
                ' SetCellValue.
                If Not BloccaRicalcolo Then
                    Me._Riga.Grid.SetCellValue(Me.Riga, 0, _Riga.Properties.Value)
                Else
                    BloccaRicalcolo = False
                End If
            ElseIf Campo.TipoCampo = CDati.TipoCampo.Albero Then

                ' Tree values pass through unchanged when they already are CValoriElenco.
                ' Otherwise the raw value is wrapped, with Descrizione produced by MMain.NT.TRD.
                ' The Elenco branch below applies the same rule.
                If TypeOf value Is CDati.CValoriElenco Then

                    _Riga.Properties.Value = value
                Else
                    _Riga.Properties.Value = New CDati.CValoriElenco With {.Valore = value, .Descrizione = MMain.NT.TRD(value)}
                End If
            ElseIf Campo.TipoCampo = CDati.TipoCampo.ElencoCheck Then

                ' Builds the displayed text by splitting on commas, trimming each item,
                ' translating it through MMain.NT.TRD and joining the results with ", ". For
                ' example, "A, B" becomes TRD("A") & ", " & TRD("B").
                Dim ValoriElenco As String = ""
                Dim arrValori() As String = Split(value, ",")
                For Each Elemento As String In arrValori
                    Elemento = Trim(Elemento)
                    ValoriElenco &= MMain.NT.TRD(Elemento) & ", "
                Next
                If ValoriElenco <> "" Then
                    ' Strips the two characters of the final ", " separator left over by the loop.
                    ValoriElenco = ValoriElenco.Substring(0, Len(ValoriElenco) - 2)
                End If
                _Riga.Properties.Value = ValoriElenco
            ElseIf Campo.TipoCampo = CDati.TipoCampo.Elenco Then

                If TypeOf value Is CDati.CValoriElenco Then

                    _Riga.Properties.Value = value
                Else
                    _Riga.Properties.Value = New CDati.CValoriElenco With {.Valore = value, .Descrizione = MMain.NT.TRD(value)}
                End If
            Else

                _Riga.Properties.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the row value directly as an Image, without the type conversion or the
    ''' background reset that ValoreCampo applies.
    ''' </summary>
    Public Property Immagine() As Image
        Get
            Return _Riga.Properties.Value
        End Get
        Set(ByVal value As Image)

            _Riga.Properties.Value = value

        End Set
    End Property

    ''' <summary>
    ''' VisibleC and Visualizzabile both map onto Riga.Visible, so hiding the row through either one
    ''' also changes what the other reports.
    ''' </summary>
    Public Property VisibleC() As Boolean Implements IControlloCampo.VisibleC

        Get
            Return Riga.Visible
        End Get
        Set(ByVal value As Boolean)
            Riga.Visible = value

        End Set
    End Property


    Public Property Visualizzabile() As Boolean Implements IControlloCampo.Visualizzabile
        Get
            Return Riga.Visible
        End Get
        Set(ByVal value As Boolean)
            Riga.Visible = value
        End Set
    End Property

    Public Property WidthC() As Integer Implements IControlloCampo.WidthC
        Get
            Return 0
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Public one-shot switch read by the check-field branch of ValoreCampo. While True, the next
    ''' check assignment does not write to the grid cell, and the flag then falls back to False.
    ''' </summary>
    Public BloccaRicalcolo As Boolean = True

End Class
