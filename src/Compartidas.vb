''' <summary>
''' Module fields are shared by the whole assembly, and Friend hides them from other assemblies.
''' Nothing here assigns them, so strings and controls stay Nothing, flags False and the splitter
''' position 0 until set.
''' </summary>
Module Compartidas

    '''''''''''''''''''''''''''''''
    '
    '   CONFIGURACION EN REGISTROS
    '
    '''''''''''''''''''''''''''''''

    '   Nombre de la aplicacion
    Friend RenvenixRegistroAplicacion As String

    '   Cadena que identifica el nombre de la aplicacion
    Friend RenvenixNombreAplicacion As String

    '   Verdadero cuando se selecciona la opcion 'Fijar ventana'
    Friend RenvenixUnaVentana As Boolean

    '   Verdadero cuando se selecciona la opcion 'Barra de navegacion'
    Friend RenvenixBarraNavegacion As Boolean

    '   Posicion de la barra separadora entre la barra de contexto y el formulario
    Friend RenvenixPosSeparador As Integer

    ''''''''''''''''''''''''''''''''''
    '
    '   CONTROLES NECESARIOS POR LOS MODULOS
    '
    ''''''''''''''''''''''''''''''''''

    '   Formulario principal, generalmente una ObjMDI
    Friend RenvenixMdiPrincipal As Form

    '   Relacion de formularios abiertos
    Friend RenvenixListaVentana As ListBox

    '   Etiqueta para mostrar el titulo de la ventana activa
    Friend RenvenixTextoVentana As MinoLixControl.RenvenixLabelVertical

    '   Assembly que contiene los formularios especificos
    Friend RenvenixAssemblyName As String

End Module
