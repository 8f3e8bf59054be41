''' <summary>Document types, by the id of doc_tipoDocumento.</summary>
Public Enum enu_tipoDocumento
    solicitud = 1
    ordenTrabajo = 2
    requisicion = 3
    cotizacion = 4
    entrada = 5
    salida = 6
    ordenCompra = 7
End Enum

''' <summary>Names of gen_config rows.</summary>
Public Enum enu_config
    f_int_NumeroDecimales
End Enum

''' <summary>Prefixes of the user's preference keys.</summary>
Public Enum enu_preferencias
    p_det_columnas
End Enum
