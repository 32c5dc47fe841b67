Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Collects report settings through the queueing methods and applies them all in Imprimir. Each run
''' clears them, so they must be queued again before the next call.
''' </summary>
Public Class RenvenixCrystal
    Private ParFields As New ParameterFields
    Private ConTempSubRep() As String
    Private FilSubRep() As FILTRO_SUBREP
    Private ParSubRep() As PARAM_SUBREP
    Private OrdCampos() As ORDEN_CAMPO
    Private OcultoCampo() As String
    Private OcultoSubRep() As String
    Private DatosCampo() As DATOS_CAMPO
    Private DatosFuente() As DATOS_FUENTE
    Private OcultoSeccion() As String
    Private OcultoSeccPie() As String
    Private DatoSeccion() As DATOS_SECCION
    Private GruposCampos() As GRUPO_CAMPO
    Private FormulasTexto() As FORMULA_TEXTO
    Private mDatos As DataSet
    Private mFiltro As String
    ''' <summary>
    ''' Must stay non-Nothing, because Imprimir calls Trim on it; Imprimir resets it to an empty
    ''' string.
    ''' </summary>
    Private mNombreImpresora As String = ""
    Private mRutaReporte As String
    ''' <summary>
    ''' Not cleared by Imprimir, so the value carries over to later print runs.
    ''' </summary>
    Private mCopias As Integer
    Private ConexBD As ConnectionInfo
    Private ConexBDTemp As ConnectionInfo

    Private Structure ORDEN_CAMPO
        Dim Tabla As String
        Dim Campo As String
        Dim Orden As SortDirection
    End Structure
    Private Structure FILTRO_SUBREP
        Dim SubRep As String
        Dim Filtro As String
    End Structure
    Private Structure PARAM_SUBREP
        Dim SubRep As String
        Dim ParFields As ParameterFields
    End Structure
    Private Structure DATOS_CAMPO
        Dim Campo As String
        Dim Largo As Integer
        Dim Alto As Integer
        Dim Left As Integer
        Dim Top As Integer
    End Structure
    Private Structure DATOS_SECCION
        Dim Seccion As String
        Dim Alto As Integer
    End Structure
    Private Structure DATOS_FUENTE
        Dim Campo As String
        Dim Tamanio As Integer
        Dim Estilo As System.Drawing.FontStyle
    End Structure
    Private Structure GRUPO_CAMPO
        Dim Indice As Short
        Dim Tabla As String
        Dim Campo As String
    End Structure
    Private Structure FORMULA_TEXTO
        Dim Formula As String
        Dim Texto As String
    End Structure
    Public Enum OPCION_INFORME
        cVistaPreliminar
        cImprimir
        cPdf
    End Enum

    ''' <summary>Conexion a Servidor y Base de datos</summary>
    ''' <param name="Valor">Matriz que contiene Datos de Conexion</param>
    ''' <param name="RutaReporte">Directorio donde se encuentra el Listado a tratar</param>
    ''' <remarks>Definiremos la conexion a la base de datos</remarks>
    Public Sub Conexion(ByVal Valor As Array, ByVal RutaReporte As String)
        ConexBD = New ConnectionInfo
        With ConexBD
            ' The array must hold at least four items in this order: server, database, user,
            ' password.
            .ServerName = Valor(0)
            .DatabaseName = Valor(1)
            .UserID = Valor(2)
            .Password = Valor(3)
        End With
        mRutaReporte = RutaReporte
    End Sub
    ''' <summary>Conexion a Servidor y Base de datos</summary>
    ''' <param name="Servidor">Nombre del Servidor</param>
    ''' <param name="BaseDato">Nombre de la Base de datos</param>
    ''' <param name="Usuario">Nombre de Usuario</param>
    ''' <param name="Clave">Password del usuario</param>
    ''' <param name="RutaReporte">Directorio donde se encuentra el Listado a tratar</param>
    ''' <remarks>Definiremos la conexion a la base de datos</remarks>
    Public Sub Conexion(ByVal Servidor As String, ByVal BaseDato As String, ByVal Usuario As String, ByVal Clave As String, ByVal RutaReporte As String)
        ConexBD = New ConnectionInfo
        With ConexBD
            .ServerName = Servidor
            .DatabaseName = BaseDato
            .UserID = Usuario
            .Password = Clave
        End With
        mRutaReporte = RutaReporte
    End Sub
    ''' <summary>Conexion a Servidor y Base de datos</summary>
    ''' <param name="Valor">Matriz que contiene Datos de Conexion</param>
    ''' <remarks>Definiremos la conexion a la base de datos</remarks>
    Public Sub ConexionTemp(ByVal Valor As Array)
        ConexBDTemp = New ConnectionInfo
        With ConexBDTemp
            ' Same four-item layout as Conexion: server, database, user, password.
            .ServerName = Valor(0)
            .DatabaseName = Valor(1)
            .UserID = Valor(2)
            .Password = Valor(3)
        End With
    End Sub
    ''' <summary>Conexion a Servidor y Base de datos</summary>
    ''' <param name="Servidor">Nombre del Servidor</param>
    ''' <param name="BaseDato">Nombre de la Base de datos</param>
    ''' <param name="Usuario">Nombre de Usuario</param>
    ''' <param name="Clave">Password del usuario</param>
    ''' <remarks>Definiremos la conexion a la base de datos</remarks>
    Public Sub ConexionTemp(ByVal Servidor As String, ByVal BaseDato As String, ByVal Usuario As String, ByVal Clave As String)
        ConexBDTemp = New ConnectionInfo
        With ConexBDTemp
            .ServerName = Servidor
            .DatabaseName = BaseDato
            .UserID = Usuario
            .Password = Clave
        End With
    End Sub
    ''' <summary>Agrega los SubReporte q se conectaran a la BD Temp</summary>
    ''' <param name="Nombre">Nombre del SubReporte</param>
    Public Sub ConexionTempAgregarSubRep(ByVal Nombre As String)
        Dim Indice As Short
        ' Nothing means no entries are queued. Each call grows the array by one and keeps
        ' duplicates. The same pattern is used by every queueing method.
        If IsNothing(ConTempSubRep) Then
            Indice = 0
        Else
            Indice = ConTempSubRep.Length
        End If
        ReDim Preserve ConTempSubRep(Indice)
        ConTempSubRep(Indice) = Nombre
    End Sub
    ''' <summary>Sobregrabamos por parámetro</summary>
    ''' <param name="Nombre">Nombre del parámetro</param>
    ''' <param name="Dato">Dato que deseas pasar por parámetro</param>
    ''' <param name="TipoDato">Tipo de Dato</param>
    Public Sub Parametro(ByVal Nombre As String, ByVal Dato As Object, ByVal TipoDato As VariantType)
        Dim ParField As New ParameterField
        Dim ParValue As New ParameterDiscreteValue
        If TipoDato = VariantType.String Then
            ' String values longer than 254 characters are shortened before being stored. Other
            ' types pass unchanged.
            If CStr(Dato).Length > 254 Then
                Dato = CStr(Dato).Substring(0, 254)
            End If
        End If
        ParValue.Value = Dato
        ParField.CurrentValues.Add(ParValue)
        ParField.ParameterFieldName = Nombre
        ParField.ParameterType = ParameterType.ReportParameter
        ParFields.Add(ParField)

    End Sub
    ''' <summary>Oculta un campo del listado</summary>
    Public Sub OcultarCampo(ByVal Nombre As String)
        Dim Indice As Short
        If IsNothing(OcultoCampo) Then
            Indice = 0
        Else
            Indice = OcultoCampo.Length
        End If
        ReDim Preserve OcultoCampo(Indice)
        OcultoCampo(Indice) = Nombre
    End Sub
    ''' <summary>Oculta sub reporte </summary>
    ''' <param name="Nombre">Nombre del sub-reporte</param>
    Public Sub OcultarSubRep(ByVal Nombre As String)
        Dim Indice As Short
        If IsNothing(OcultoSubRep) Then
            Indice = 0
        Else
            Indice = OcultoSubRep.Length
        End If
        ReDim Preserve OcultoSubRep(Indice)
        OcultoSubRep(Indice) = Nombre
    End Sub
    ''' <summary>Modifica datos de un campo en el listado</summary>
    ''' <param name="Nombre">Nombre del Campo</param>
    ''' <param name="Largo">Largo del Campo (opcional)</param>
    ''' <param name="Alto">Alto del Campo (opcional)</param>
    ''' <param name="Left">Posicion Left del Campo (opcional)</param>
    ''' <param name="Top">Posicion Top del Campo (opcional)</param>
    Public Sub DatoCampo(ByVal Nombre As String, Optional ByVal Largo As Integer = -1, Optional ByVal Alto As Integer = -1,
                         Optional ByVal Left As Integer = -1, Optional ByVal Top As Integer = -1)
        Dim Indice As Short
        If IsNothing(DatosCampo) Then
            Indice = 0
        Else
            Indice = DatosCampo.Length
        End If
        ReDim Preserve DatosCampo(Indice)
        DatosCampo(Indice).Campo = Nombre
        DatosCampo(Indice).Largo = Largo
        DatosCampo(Indice).Alto = Alto
        DatosCampo(Indice).Top = Top
        DatosCampo(Indice).Left = Left

    End Sub
    ''' <summary>Modifica datos de un campo en el listado</summary>
    ''' <param name="Nombre">Nombre del Campo</param>
    ''' <param name="Tamanio">Tamaño de la letra</param>
    ''' <param name="Estilo">Tipo de letra (regular, negrita, subrallado,italica)</param>
    Public Sub DatoFuente(ByVal Nombre As String, Optional ByVal Tamanio As Integer = 10, Optional ByVal Estilo As System.Drawing.FontStyle = FontStyle.Regular)
        Dim Indice As Short

        If IsNothing(DatosFuente) Then
            Indice = 0
        Else
            Indice = DatosFuente.Length
        End If
        ReDim Preserve DatosFuente(Indice)
        DatosFuente(Indice).Campo = Nombre
        DatosFuente(Indice).Tamanio = Tamanio
        DatosFuente(Indice).Estilo = Estilo

    End Sub
    ''' <summary>Oculta una seccion del listado que se esta por imprimir</summary>
    ''' <param name="Nombre">Nombre de la seccion, por ej.: "Section2"</param>
    Public Sub OcultarSeccion(ByVal Nombre As String)
        Dim Indice As Short
        If IsNothing(OcultoSeccion) Then
            Indice = 0
        Else
            Indice = OcultoSeccion.Length
        End If
        ReDim Preserve OcultoSeccion(Indice)
        OcultoSeccion(Indice) = Nombre
    End Sub
    ''' <summary>Oculta una seccion pie del listado que se esta por imprimir</summary>
    ''' <param name="Nombre">Nombre de la seccion, por ej.: "Section2"</param>
    Public Sub OcultarSeccPie(ByVal Nombre As String)
        Dim Indice As Short
        If IsNothing(OcultoSeccPie) Then
            Indice = 0
        Else
            Indice = OcultoSeccPie.Length
        End If
        ReDim Preserve OcultoSeccPie(Indice)
        OcultoSeccPie(Indice) = Nombre
    End Sub
    ''' <summary>Define el Alto de una seccion del listado que se esta por imprimir</summary>
    ''' <param name="Nombre">Nombre de la seccion, por ej.: "Section2"</param>
    ''' <param name="Alto">Nuevo alto de la seccion</param>
    Public Sub DatosSeccion(ByVal Nombre As String, ByVal Alto As Integer)
        Dim Indice As Short
        If IsNothing(DatoSeccion) Then
            Indice = 0
        Else
            Indice = DatoSeccion.Length
        End If
        ReDim Preserve DatoSeccion(Indice)
        DatoSeccion(Indice).Seccion = Nombre
        DatoSeccion(Indice).Alto = Alto
    End Sub
    ''' <summary>Agrega orden de un campo</summary>
    ''' <param name="Tabla">Nombre de la tabla que vamos ordenar</param>
    ''' <param name="Campo">Nombre del Campo</param>
    ''' <param name="Orden">Direccion del orden (Ascendente o Descendente)</param>
    Public Sub OrdenCampo(ByVal Tabla As String, ByVal Campo As String, ByVal Orden As SortDirection)
        Dim Indice As Short
        If IsNothing(OrdCampos) Then
            Indice = 0
        Else
            Indice = OrdCampos.Length
        End If
        ReDim Preserve OrdCampos(Indice)
        OrdCampos(Indice).Tabla = Tabla
        OrdCampos(Indice).Campo = Campo
        OrdCampos(Indice).Orden = Orden
    End Sub
    ''' <summary>Agrega condicion de grupo por un campo</summary>
    ''' <param name="Indice">Indice del Grupo en Crystal</param>
    ''' <param name="Tabla">Nombre de la tabla que iniciara el grupo</param>
    ''' <param name="Campo">Nombre del Campo</param>
    Public Sub GrupoCampo(ByVal Indice As String, ByVal Tabla As String, ByVal Campo As String)
        Dim Indice2 As Short
        If IsNothing(GruposCampos) Then
            Indice2 = 0
        Else
            Indice2 = GruposCampos.Length
        End If
        ReDim Preserve GruposCampos(Indice2)
        ' Indice arrives as text and is converted here. A non-numeric value throws at queue time,
        ' outside the error handler in Imprimir.
        GruposCampos(Indice2).Indice = CShort(Indice)
        GruposCampos(Indice2).Tabla = Tabla
        GruposCampos(Indice2).Campo = Campo
    End Sub
    ''' <summary>Agrega texto a una formula</summary>
    ''' <param name="NomFormula">Nombre de la formula en el informe</param>
    ''' <param name="Texto">Texto que tendra la formula</param>
    Public Sub FormulaTexto(ByVal NomFormula As String, ByVal Texto As String)
        Dim Indice As Short
        If IsNothing(FormulasTexto) Then
            Indice = 0
        Else
            Indice = FormulasTexto.Length
        End If
        ReDim Preserve FormulasTexto(Indice)
        FormulasTexto(Indice).Formula = NomFormula
        FormulasTexto(Indice).Texto = Texto
    End Sub
    ''' <summary>Filtramos los listados</summary>
    Public WriteOnly Property Filtro() As String
        Set(ByVal value As String)
            mFiltro = value
        End Set
    End Property
    ''' <summary>Filtramos los sub reportes</summary>
    ''' <param name="SubRep">Sub reporte a filtrar</param>
    ''' <param name="Filtro">Filtro</param>
    Public Sub FiltroSubRep(ByVal SubRep As String, ByVal Filtro As String)
        Dim Indice As Short
        If IsNothing(FilSubRep) Then
            Indice = 0
        Else
            Indice = FilSubRep.Length
        End If
        ReDim Preserve FilSubRep(Indice)
        FilSubRep(Indice).SubRep = SubRep
        FilSubRep(Indice).Filtro = Filtro
    End Sub
    ''' <summary>Sobregrabamos por parámetro</summary>
    ''' <param name="SubReporte">Nombre de sub-reporte</param>
    ''' <param name="Nombre">Nombre del parámetro</param>
    ''' <param name="Dato">Dato que deseas pasar por parámetro</param>
    ''' <param name="TipoDato">Tipo de Dato</param>
    Public Sub ParametroSubReporte(ByVal SubReporte As String, ByVal Nombre As String, ByVal Dato As Object, ByVal TipoDato As VariantType)
        Dim ParField As New ParameterField
        Dim ParValue As New ParameterDiscreteValue
        Dim Indice As Short
        ParValue.Value = Dato
        ParField.CurrentValues.Add(ParValue)
        ParField.ParameterFieldName = Nombre
        ParField.ParameterType = ParameterType.ReportParameter
        ParFields.Add(ParField)

        If IsNothing(ParSubRep) Then
            Indice = 0
        Else
            Indice = ParSubRep.Length
        End If
        ReDim Preserve ParSubRep(Indice)
        ParSubRep(Indice).SubRep = SubReporte
        ' Each entry stores a reference to the same ParFields collection used for the main report.
        ' A sub-report therefore receives any queued parameter whose name matches, and the main
        ' report also receives sub-report parameters with matching names.
        ParSubRep(Indice).ParFields = ParFields

    End Sub
    ''' <summary>Datos que llenaran el listado</summary>
    Public WriteOnly Property Datos() As DataSet
        Set(ByVal value As System.Data.DataSet)
            mDatos = value
        End Set
    End Property
    ''' <summary>Nombre de la impresora activa</summary>
    Public WriteOnly Property NombreImpresora() As String
        Set(ByVal value As String)
            mNombreImpresora = value
        End Set
    End Property
    ''' <summary>Numero de copias a Imprimir</summary>
    Public WriteOnly Property Copias() As Integer
        Set(ByVal value As Integer)
            mCopias = value
        End Set
    End Property
    ''' <summary>Imprime el informe solicitado</summary>
    ''' <param name="NomReporte">Nombre del informe a imprimir</param>
    ''' <param name="Accion">Accion a realizar con el informe</param>
    ''' <param name="Titulo">Titulo del informe (Opcional)</param>
    ''' <param name="ArchPdf">Archivo pdf a generar</param>
    Public Sub Imprimir(ByVal NomReporte As String, ByVal Accion As OPCION_INFORME, Optional ByVal Titulo As String = "", Optional ByVal ArchPdf As String = "")
        Dim rpt As New ReportDocument
        Dim ConexBD2 As ConnectionInfo
        Dim i As Short
        Dim rptObj As ReportObject
        Dim rptSubObj As SubreportObject
        Dim rptSub As ReportDocument
        Dim pf As ParameterFieldDefinition
        Dim pf2 As ParameterField
        Dim FParam As PARAM_SUBREP
        Dim Pantalla As New RenvenixPantalla
        Dim Field As FieldObject
        Dim Fuente As System.Drawing.Font
        Dim FieldDef As FieldDefinition
        Dim EsOculto As Boolean
        Dim Opciones As DiskFileDestinationOptions
        Dim ExportOpts As ExportOptions

        Try

            ' The wait cursor is restored in Finally even if preparation fails.
            Pantalla.CursorMdi = Cursors.WaitCursor

            'Antes chequeamos si tenemos conexion temporal a la BD
            If IsNothing(ConexBDTemp) Or Not IsNothing(ConTempSubRep) Then
                ' Clone gives this run its own ConnectionInfo instance.
                ConexBD2 = ConexBD.Clone
            Else
                ConexBD2 = ConexBDTemp.Clone
            End If

            'Primero cargamos el reporte
            rpt.Load(mRutaReporte & NomReporte)
            'Establecemos la conexion con la Base de datas
            Call AsignarConexion(rpt, ConexBD2)

            'Ocultamos o preparamos los sub reportes
            For Each rptObj In rpt.ReportDefinition.ReportObjects
                ' An exact type match; only subreport objects are hidden or prepared here.
                If rptObj.GetType Is GetType(CrystalDecisions.CrystalReports.Engine.SubreportObject) Then
                    EsOculto = False
                    If Not IsNothing(OcultoSubRep) Then
                        For i = 0 To OcultoSubRep.Length - 1
                            ' Hidden sub-reports are never opened, so their connection, parameters
                            ' and filters are skipped.
                            If OcultoSubRep(i) = rptObj.Name Then
                                rptObj.ObjectFormat.EnableSuppress = True
                                EsOculto = True
                            End If
                        Next
                    End If
                    If Not EsOculto Then
                        rptSubObj = rptObj
                        rptSub = rptSubObj.OpenSubreport(rptSubObj.SubreportName)
                        ' Sub-reports are matched here and for parameters by rptSub.Name. Filters
                        ' are matched by SubreportName, and hiding by the object name, so each
                        ' list must use the matching kind of name.
                        If IsNothing(ConTempSubRep) OrElse System.Array.IndexOf(ConTempSubRep, rptSub.Name) < 0 Then
                            Call AsignarConexion(rptSub, ConexBD2)
                        Else
                            Call AsignarConexion(rptSub, ConexBDTemp)
                        End If
                        If Not IsNothing(ParSubRep) Then
                            For Each pf In rptSub.DataDefinition.ParameterFields
                                For Each FParam In ParSubRep
                                    If FParam.SubRep = rptSub.Name Then
                                        For Each pf2 In FParam.ParFields
                                            If pf.ParameterFieldName = pf2.ParameterFieldName Then
                                                pf.ApplyCurrentValues(pf2.CurrentValues)
                                                ' Leaves only the loop over this entry's fields. A
                                                ' later ParSubRep entry for the same sub-report can
                                                ' still apply a value to the same parameter.
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Next
                            Next

                        End If
                        If Not IsNothing(FilSubRep) Then
                            For i = 0 To FilSubRep.Length - 1
                                If FilSubRep(i).SubRep = rptSubObj.SubreportName Then
                                    rptSub.DataDefinition.RecordSelectionFormula = FilSubRep(i).Filtro
                                    ' Only the first filter queued for a sub-report is applied;
                                    ' later ones for the same name are ignored.
                                    Exit For
                                End If
                            Next

                        End If
                    End If
                End If
            Next
            'cargamos los parametros
            For Each pf In rpt.DataDefinition.ParameterFields
                ' Only report parameters with a queued value of the same name are set; others keep
                ' the report's own prompting or defaults.
                For Each pf2 In ParFields
                    If pf.ParameterFieldName = pf2.ParameterFieldName Then
                        pf.ApplyCurrentValues(pf2.CurrentValues)
                        Exit For
                    End If
                Next
            Next

            'Ocultamos los campos que se estipularon a ocultar
            If Not IsNothing(OcultoCampo) Then
                For i = 0 To OcultoCampo.Length - 1
                    ' Objects are looked up by name. An unknown name throws, and the rest of the
                    ' preparation and output is skipped.
                    rpt.ReportDefinition.ReportObjects(OcultoCampo(i)).ObjectFormat.EnableSuppress = True
                Next
            End If
            'Ahora cambiamos datos a campos
            If Not IsNothing(DatosCampo) Then
                For i = 0 To DatosCampo.Length - 1
                    ' -1 means leave that dimension unchanged, so -1 itself can never be set.
                    ' Entries are applied in order, so a later entry for the same field wins.
                    If DatosCampo(i).Largo <> -1 Then rpt.ReportDefinition.ReportObjects.Item(DatosCampo(i).Campo).Width = DatosCampo(i).Largo
                    If DatosCampo(i).Alto <> -1 Then rpt.ReportDefinition.ReportObjects.Item(DatosCampo(i).Campo).Height = DatosCampo(i).Alto
                    If DatosCampo(i).Top <> -1 Then rpt.ReportDefinition.ReportObjects.Item(DatosCampo(i).Campo).Top = DatosCampo(i).Top
                    If DatosCampo(i).Left <> -1 Then rpt.ReportDefinition.ReportObjects.Item(DatosCampo(i).Campo).Left = DatosCampo(i).Left
                Next

            End If
            'Ahora cambiamos la letra de un campo
            If Not IsNothing(DatosFuente) Then
                For i = 0 To DatosFuente.Length - 1
                    ' The font name is always Times New Roman; only size and style come from the
                    ' queued entry.
                    Fuente = New System.Drawing.Font("Times New Roman", DatosFuente(i).Tamanio, DatosFuente(i).Estilo)
                    ' The named object must be a field object; any other report object fails the
                    ' assignment and aborts the run.
                    Field = rpt.ReportDefinition.ReportObjects.Item(DatosFuente(i).Campo)
                    Call Field.ApplyFont(Fuente)
                Next
            End If
            'Ocultamos las secciones estipuladas a ocultar
            If Not IsNothing(OcultoSeccion) Then
                For i = 0 To OcultoSeccion.Length - 1
                    rpt.ReportDefinition.Sections(OcultoSeccion(i)).SectionFormat.EnableSuppress = True
                Next
            End If
            'Ocultamos las secciones pies estipuladas a ocultar
            If Not IsNothing(OcultoSeccPie) Then
                For i = 0 To OcultoSeccPie.Length - 1
                    ' Footer sections are looked up in the same Sections collection as other
                    ' sections, by name.
                    rpt.ReportDefinition.Sections(OcultoSeccPie(i)).SectionFormat.EnableSuppress = True
                Next
            End If
            'Cambiamos el Alto de las secciones definidas
            If Not IsNothing(DatoSeccion) Then
                For i = 0 To DatoSeccion.Length - 1
                    rpt.ReportDefinition.Sections(DatoSeccion(i).Seccion).Height = DatoSeccion(i).Alto
                Next
            End If

            If Not IsNothing(OrdCampos) Then
                Dim Sort As CrystalDecisions.CrystalReports.Engine.SortFields
                Dim Indice As Int16
                Sort = rpt.DataDefinition.SortFields
                Indice = 0
                ' Counts the group sort fields so the requested sorts are written after them. E.g.
                ' with 2 group sorts, OrdCampos(0) goes to Sort(2) and OrdCampos(1) to Sort(3).
                For i = 0 To rpt.DataDefinition.SortFields.Count - 1
                    If rpt.DataDefinition.SortFields(i).SortType = CrystalDecisions.Shared.SortFieldType.GroupbyField Then
                        Indice = Indice + 1
                    End If
                Next
                For i = 0 To OrdCampos.Length - 1
                    FieldDef = rpt.Database.Tables.Item(OrdCampos(i).Tabla).Fields(OrdCampos(i).Campo)
                    ' Existing sort entries are overwritten, not added. The report must already
                    ' define at least the group sorts plus OrdCampos.Length sort fields, or the
                    ' index fails and the run aborts.
                    Sort(i + Indice).Field = FieldDef
                    Sort(i + Indice).SortDirection = OrdCampos(i).Orden
                Next
            End If


            If Not IsNothing(GruposCampos) Then
                For i = 0 To GruposCampos.Length - 1
                    FieldDef = rpt.Database.Tables.Item(GruposCampos(i).Tabla).Fields(GruposCampos(i).Campo)
                    ' Groups are addressed by the index given to GrupoCampo, and that group must
                    ' already exist in the report.
                    rpt.DataDefinition.Groups(GruposCampos(i).Indice).ConditionField = FieldDef
                Next
            End If

            If Not IsNothing(FormulasTexto) Then
                For i = 0 To FormulasTexto.Length - 1
                    rpt.DataDefinition.FormulaFields.Item(FormulasTexto(i).Formula).Text = FormulasTexto(i).Texto
                Next
            End If

            ' Always assigned, so whatever Filtro holds replaces the report's own selection
            ' formula.
            rpt.DataDefinition.RecordSelectionFormula = mFiltro
            If mNombreImpresora.Trim <> "" Then rpt.PrintOptions.PrinterName = mNombreImpresora
            'Devolvemos el informe listo para imprimir o exportar
            If Accion = OPCION_INFORME.cImprimir Then
                ' Start and end page 0 print the whole report, uncollated. mCopias is 0 until set
                ' and is not reset between runs.
                rpt.PrintToPrinter(mCopias, False, 0, 0)
            ElseIf Accion = OPCION_INFORME.cVistaPreliminar Then
                ' The loaded document is handed to the viewer, and frmReporte closes it.
                Pantalla.AbrirFormCrystal(rpt, Titulo)
                rpt = Nothing
            Else
                ' Any action other than printing or preview is treated as PDF export. With no file
                ' name nothing is output and no error is raised.
                If ArchPdf <> "" Then
                    Opciones = New DiskFileDestinationOptions
                    Opciones.DiskFileName = ArchPdf
                    ExportOpts = rpt.ExportOptions
                    With ExportOpts
                        .ExportDestinationType = ExportDestinationType.DiskFile
                        .ExportFormatType = ExportFormatType.PortableDocFormat
                        .DestinationOptions = Opciones
                    End With
                    rpt.Export()
                End If
            End If

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so the caller cannot tell whether
            ' output was produced.
            Pantalla.MensajeError(ex, "Error al ejecutar reporte")
        Finally
            ' The loaded document is closed here unless the viewer took it.
            If Not IsNothing(rpt) Then rpt.Close()
            ' Every queued setting is cleared after each run, whether it succeeded or failed.
            ' ConexBD, the report path and mCopias persist into the next call.
            ParFields = New ParameterFields
            ConexBDTemp = Nothing
            OrdCampos = Nothing
            FilSubRep = Nothing
            ParSubRep = Nothing
            GruposCampos = Nothing
            FormulasTexto = Nothing
            mDatos = Nothing
            mFiltro = ""
            mNombreImpresora = ""
            OcultoCampo = Nothing
            OcultoSubRep = Nothing
            DatosCampo = Nothing
            DatosFuente = Nothing
            OcultoSeccion = Nothing
            OcultoSeccPie = Nothing
            DatoSeccion = Nothing
            ConTempSubRep = Nothing
            Pantalla.CursorMdi = Cursors.Default
        End Try
    End Sub
    Private Sub AsignarConexion(ByRef rpt As ReportDocument, ByVal Conex As ConnectionInfo)
        Dim cnTableLogOnInfo As TableLogOnInfo
        Dim rptTable As Table
        Dim rptTables As Tables
        rptTables = rpt.Database.Tables
        Dim NombreTabla As String
        If IsNothing(mDatos) Then
            For Each rptTable In rptTables
                ' Takes the text after the last dot of the table location, e.g.
                ' "Ventas.dbo.Clientes" gives "Clientes". Only tables whose location ends in their
                ' own name are rebound, and they are pointed at "<DatabaseName>.dbo.<name>".
                ' Tables with a different name keep the logon stored in the report.
                NombreTabla = rptTable.Location.Substring(rptTable.Location.LastIndexOf(".") + 1)
                If NombreTabla = rptTable.Name Then
                    cnTableLogOnInfo = rptTable.LogOnInfo
                    cnTableLogOnInfo.ConnectionInfo = Conex
                    rptTable.ApplyLogOnInfo(cnTableLogOnInfo)
                    rptTable.Location = Conex.DatabaseName & ".dbo." & NombreTabla
                End If
            Next
        Else
            ' With a DataSet set, each report table whose name matches a DataTable.TableName gets
            ' that in-memory data. Unmatched tables fall back to the database connection with the
            ' same location rule.
            For Each rptTable In rptTables
                Dim tTable As DataTable
                Dim encontro As Boolean = False
                For Each tTable In mDatos.Tables
                    If tTable.TableName = rptTable.Name Then
                        rptTable.SetDataSource(tTable)
                        encontro = True
                        Exit For
                    End If
                Next
                If Not encontro Then
                    NombreTabla = rptTable.Location.Substring(rptTable.Location.LastIndexOf(".") + 1)
                    If NombreTabla = rptTable.Name Then
                        cnTableLogOnInfo = rpt.Database.Tables(rptTable.Name).LogOnInfo
                        cnTableLogOnInfo.ConnectionInfo = Conex
                        rptTable.ApplyLogOnInfo(cnTableLogOnInfo)
                        rptTable.Location = Conex.DatabaseName & ".dbo." & NombreTabla
                    End If
                End If
            Next
        End If
    End Sub
End Class
