' Assigning a field editor stores it, relabels two buttons with translated save and reset texts,
' and shows the reset button.
Imports NCalc.Handlers
Imports System.Windows.Forms
Imports NCalc
Imports NCalc.Domain
Imports DevExpress.XtraEditors
Partial Class FCampo
    Inherits DevExpress.XtraEditors.XtraForm

   Public Property EditorCampi() As CEditorCampi
      Get
         Return _EditorCampi
      End Get
      Set(ByVal value As CEditorCampi)
         ' Nothing is accepted as well, and the buttons still change.
         _EditorCampi = value
         SimpleButton4.Text = MMain.NT.TR("SAVE")
         SimpleButton1.Text = MMain.NT.TR("RESET2")
         SimpleButton1.Visible = True
      End Set
   End Property
End Class
