''' <summary>
''' Events of the expression engine. OnCalculateExpressions has no TipoScript of its own, so it takes a
''' number no TipoScript uses: no script can be bound to it from the script editor.
''' </summary>
Class ScriptManager
    Enum EventTriggered
        OnCalculateExpressions = 50
    End Enum
End Class
