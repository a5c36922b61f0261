Partial Class CSincro
  ''' <summary>lo_syncbox.typeoperation: le righe esportate dalla sincronizzazione hanno 0</summary>
  Public Enum TipoOperazione
    Modifica = 0
  End Enum
End Class
