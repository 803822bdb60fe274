''' <summary>
''' Module fields are process-wide; gTransportManager stays Nothing until assigned.
''' </summary>
Public Module defs

    'Definimos un controlador de transacciones
    Public gTransportManager As Transport.cTransportMgr

End Module
