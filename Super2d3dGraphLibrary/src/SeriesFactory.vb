Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Gathers chart data as one ArrayList per series, with tooltips and colours kept in arrays
''' parallel to the series. Items go to the series at index, the last one created. The _set
''' flags record which optional structures were touched since Reset, so ApplyTo passes only
''' those.
''' </summary>
Public Class SeriesFactory

	Public Delegate Function f_y(ByVal x As Double, ByVal z As Double) As Double

	''' <summary>
	''' Crea puntos interpolando una función y(x,z)
	''' </summary>
	''' <param name="x_min"></param>
	''' <param name="x_max"></param>
	''' <param name="x_step"></param>
	''' <param name="z_min"></param>
	''' <param name="z_max"></param>
	''' <param name="z_step"></param>
	''' <param name="y"></param>
	''' <remarks></remarks>
	Public Sub AddPoints(ByVal x_min As Double, ByVal x_max As Double, ByVal x_step As Double, _
						 ByVal z_min As Double, ByVal z_max As Double, ByVal z_step As Double, _
						 ByRef y As f_y)

		' Each x value opens a series and each z adds one (x, y(x, z), z) point to it. For
		' example, x 0 to 1 step 0.5 with z 0 to 2 step 1 gives three series of three points.
		' A step of zero never ends its loop.
		Dim x, z As Double
		For x = x_min To x_max Step x_step
			Me.NewSerie()
			For z = z_min To z_max Step z_step
				Me.AddPoint(x, y(x, z), z)
			Next
		Next

	End Sub

	Private arrSeries() As ArrayList
	Private arrToolTips() As ArrayList
	Private tooltips_set As Boolean
	Private arrColors() As List(Of Color)
	Private colors_set As Boolean
	Private arrItemsLegend() As String
	Private itemsLegend_set As Boolean
	Private arrSeriesLineStyle() As Pen
	Private seriesLineStyle_set As Boolean
	Private index As Integer = -1
	Private m_strFormula As String
	Private arrValuesCaptions() As String
	Private valuesCaptions_set As Boolean

	Public Sub New()
		Me.Reset()
	End Sub

	''' <summary>
	''' After Reset there is exactly one empty series at index 0, and the legend, line style and
	''' caption arrays each hold a single Nothing slot.
	''' </summary>
	Public Sub Reset()
		index = -1
		ReDim Me.arrSeries(0)
		ReDim Me.arrToolTips(0)
		Me.tooltips_set = False
		ReDim Me.arrColors(0)
		Me.colors_set = False
		ReDim Me.arrItemsLegend(0)
		Me.itemsLegend_set = False
		ReDim Me.arrSeriesLineStyle(0)
		Me.seriesLineStyle_set = False

		ReDim Me.arrValuesCaptions(0)
		Me.valuesCaptions_set = False

		' arrSeries(0) is Nothing at this point, so the empty-series check in NewSerie passes
		' and index becomes 0.
		Me.NewSerie()
	End Sub

	''' <summary>
	''' Crea una nueva serie
	''' </summary>
	''' <remarks>
	''' Añade el punto a la última serie creada. Para crear una nueva serie hay que llamar al 
	''' método NewSerie()
	'''
	''' CUIDADO!!! si la serie que supuestamente habría que crear y rellenar de puntos está 
	''' vacía (sin puntos, porque se ha creado por ejemplo llamando a NewSerie() sin añadir ningún
	''' punto) no la crea, ya que la serie anterior sigue vacía...
	''' </remarks>
	Public Sub NewSerie()
		' Comprueba si el primer elemento de la estructura de series está vacío. Si lo está, no 
		' vuelve a crear otro elemento, ya que esa serie está vacía
		If Not Me.arrSeries(0) Is Nothing AndAlso Me.arrSeries(0).Count = 0 Then Exit Sub

		' Crea e incrementa el índice, necesario para las siguientes declaraciones
		index += 1
		' Hay que crear un elemento nuevo en la estructura
		ReDim Preserve Me.arrSeries(index)
		' Reached only when series 0 is Nothing or has items. While series 0 is empty,
		' NewSerie returns early and the first series is reused. Once it has items, a new
		' series is added even if the last one is still empty.
		Me.arrSeries(index) = New ArrayList

		' Miramos si hay que añadirle algún punto nuevo a la estructura de tooltips
		ReDim Preserve Me.arrToolTips(index)
		' arrToolTips and arrColors grow here in step with arrSeries, so their lengths match
		' it unless the Series or ToolTips property replaces an array.
		Me.arrToolTips(index) = New ArrayList

		' Miramos si tnemos que incrementar la estructura de colores
		ReDim Preserve Me.arrColors(index)
		Me.arrColors(index) = New List(Of Color)

	End Sub

	''' <summary>
	''' Estilo de dibujo de la última serie creada
	''' </summary>
	''' <param name="p"></param>
	''' <remarks></remarks>
	Public Sub SerieLineStyle(ByVal p As Pen)
		Dim s As Integer
		'Ajusta el tamaño de la estructura de estilos de serie al numero actual de series
		s = Me.arrSeries.Length - 1
		' The style goes to the slot of the last series. Slots of series without a style stay
		' Nothing.
		If s >= Me.arrSeriesLineStyle.Length Then
			ReDim Preserve Me.arrSeriesLineStyle(s)
		End If
		Me.arrSeriesLineStyle(s) = p
		'Activa el flag de estilos de serie establecidos, será requerido por Applyto()
		Me.seriesLineStyle_set = True
	End Sub

	''' <summary>
	''' Añade un punto a la serie actual, con valor vacío (No data)
	''' </summary>
	''' <remarks>Este punto será 'saltado' por el algoritmo de dibujado y por tanto no será visible
	''' ni estará incluido en el todal de puntos a representar</remarks>
	Public Sub AddValueEmpty()
		' Añade un punto vacío a la serie
		Me.arrSeries(Me.index).Add(Nothing)
	End Sub

	Public Sub AddValue(ByVal v As Double)
		Me.arrSeries(Me.index).Add(v)

	End Sub

	Public Sub AddValueCaption(ByVal s As String)
		Dim i As Integer

		' Captions start at slot 1, because Reset leaves slot 0 as Nothing and each call
		' appends after the current length. For example, two calls after Reset fill slots 1
		' and 2.
		i = Me.arrValuesCaptions.Length
		ReDim Preserve Me.arrValuesCaptions(i)
		Me.arrValuesCaptions(i) = s
		Me.valuesCaptions_set = True
	End Sub

	''' <summary>
	''' Añade un punto a la última serie creada
	''' </summary>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <remarks></remarks>
	Public Sub AddPoint(ByVal x As Double, ByVal y As Double)

		' Items carry no type tag. AddPoint(x, y) and AddHighLow both store two Doubles, and
		' AddBubble, AddHighLowClose and AddPoint(x, y, stdDev) all store three, so items of
		' different kinds look alike to whatever reads the series.
		Me.arrSeries(Me.index).Add(New Double() {x, y})
	End Sub

	''' <summary>
	''' Añade un punto a la última serie creada
	''' </summary>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <remarks></remarks>
	Public Sub AddBubble(ByVal x As Double, ByVal y As Double, ByVal size As Double)
		Me.arrSeries(Me.index).Add(New Double() {x, y, size})
	End Sub

	''' <summary>
	''' ´Añade un tooltip al punto actual (último añadido a la última serie creada)
	''' </summary>
	''' <param name="s">El tooltip</param>
	''' <remarks></remarks>
	Public Sub AddToolTip(ByVal s As String)
		' Tooltips match points only by position within their series, so call this once after
		' each point added to the last series.
		Dim n_series, n_puntos, i As Integer
		'Determina el número de la última serie creada
		n_series = Me.arrSeries.Length
		'Miramos si hay que añadir alguna serie nueva a la estructura d tooltips
		If Me.arrToolTips.Length < n_series Then
			' Reached only when arrSeries is longer than arrToolTips, which NewSerie on its
			' own never causes.
			ReDim Preserve Me.arrToolTips(n_series)
			'Si hasta el momento no se han añadido tooltips, procede a su inicialización
			For i = 1 To n_series - 1
				'Determina el número de puntos de la serie
				n_puntos = Me.arrSeries(i).Count
				If Me.arrToolTips(i) Is Nothing Then Me.arrToolTips(i) = New ArrayList
				'Completa los tooltips del resto de series con nulos hasta alcanzar el número
				Do While Me.arrToolTips(i).Count < n_puntos
					Me.arrToolTips(i).Add("$$")

				Loop

			Next

		End If

		'Añade el tooltip deseado al punto actual
		Me.arrToolTips(Me.index).Add(s)

		'Activa el flag de tooltips establecidos, será requerido por Applyto() y ChartCreator()
		Me.tooltips_set = True

	End Sub

	Public Sub ItemColor(ByVal c As Drawing.Color)
		' The colour lands at the position of the last point, with earlier uncoloured points
		' padded with Transparent first. For example, with three points and no colours, two
		' Transparent entries are added and c goes to slot 2. A second call for the same point
		' appends after it.
		Dim n_series, n_puntos As Integer
		'Determina el número de la última serie creada
		n_series = Me.arrSeries.Length
		'Miramos si hay que añadir alguna serie nueva a la estructura de colores
		If Me.arrColors.Length < n_series Then
			ReDim Preserve Me.arrColors(n_series)
			If Me.arrColors(n_series - 1) Is Nothing Then Me.arrColors(n_series - 1) = New List(Of Color)
		End If
		'Determina el número de puntos de la serie
		n_puntos = Me.arrSeries(n_series - 1).Count
		'Completa los colores de la última serie con transparentes hasta alcanzar el número
		Do While Me.arrColors(n_series - 1).Count < (n_puntos - 1)
			Me.arrColors(n_series - 1).Add(Color.Transparent)

		Loop

		'Añade el color deseado al punto actual
		Me.arrColors(Me.index).Add(c)

		'Activa el flag de Color establecidos, será requerido por ChartCreator()
		Me.colors_set = True

	End Sub

	Public Sub ItemLegend(ByVal s As String)
		' One legend array is shared by all series and indexed by point position. The text
		' goes to the slot of the last point of the last series and overwrites any earlier
		' text there. For example, 4 points put it in slot 3, and an empty series uses slot 0.
		Dim n_series, n_puntos As Integer
		'Determina el número de la última serie creada
		n_series = Me.arrSeries.Length - 1

		'Determina el número de puntos de la serie
		n_puntos = System.Math.Max(Me.arrSeries(n_series).Count - 1, 0)
		'Miramos si hay que añadir alguna elemento nuevo a la estructura de leyendas
		If Me.arrItemsLegend.Length - 1 < n_puntos Then
			ReDim Preserve Me.arrItemsLegend(n_puntos)
		End If
		'Añade la leyenda
		Me.arrItemsLegend(n_puntos) = s

		'Activa el flag de Legends establecidos, será requerido por ChartCreator()
		Me.itemsLegend_set = True

	End Sub

	''' <summary>
	''' Añade un par de puntos donde guardar valores mínimo y máximo a la última serie creada
	''' </summary>
	''' <param name="min">Valor mínimo</param>
	''' <param name="max">Valor máximo</param>
	''' <remarks></remarks>
	Public Sub AddHighLow(ByVal min As Double, ByVal max As Double)
		Me.arrSeries(Me.index).Add(New Double() {min, max})

	End Sub

	''' <summary>
	''' Añade un punto donde guardar valores mínimo, máximo y cierre a la última serie creada
	''' </summary>
	''' <param name="min">Valor mínimo</param>
	''' <param name="max">Valor máximo</param>
	''' <param name="close">Valor de cierre</param>
	''' <remarks></remarks>
	Public Sub AddHighLowClose(ByVal min As Double, ByVal max As Double, ByVal close As Double)
		Me.arrSeries(Me.index).Add(New Double() {min, max, close})

	End Sub

	''' <summary>
	''' Añade un punto donde guardar valores mínimo, máximo, apertura y cierre a la última serie creada
	''' </summary>
	''' <param name="min">Valor mínimo</param>
	''' <param name="max">Valor máximo</param>
	''' <param name="open">Valor de apertura</param>
	''' <param name="close">Valor de cierre</param>
	''' <remarks></remarks>
	Public Sub AddHighLowOpenClose(ByVal min As Double, ByVal max As Double, ByVal open As Double, ByVal close As Double)
		Me.arrSeries(Me.index).Add(New Double() {min, max, open, close})

	End Sub

	Public Sub AddDateTimeValue(ByVal d As Date, ByVal y As Double)

		' Date values are stored as Object pairs. The empty variant keeps the date with
		' Nothing as the value.
		Me.arrSeries(Me.index).Add(New Object() {d, y})

	End Sub

	Public Sub AddDateTimeValueEmpty(ByVal d As Date)

		Me.arrSeries(Me.index).Add(New Object() {d, Nothing})

	End Sub

	Public Sub AddPoint(ByVal x As Double, ByVal y As Double, ByVal stdDev As Double)
		Me.arrSeries(Me.index).Add(New Double() {x, y, stdDev})

	End Sub

	''' <summary>
	''' Aplica la triangulación de Delaunay a los puntos de la primera serie
	''' </summary>
	''' <remarks></remarks>
	Public Sub GenerateMesh()
		Dim dt As New DelaunayTriangulation
		' Only series 0 is triangulated and replaced. Tooltips and colours recorded for its
		' points are not adjusted.
		dt.AssignData(Me.Series(0))
		dt.DoTriangulation()

		Me.Series(0) = dt.getPoints
	End Sub

	''' <summary>
	''' Pasa toda la informacion contendida en la factoria al gráfico formateado en
	''' el objeto 'chart' tipo Chart. Al final llama a refresh para que se muestren los 
	''' cambios
	''' </summary>
	''' <param name="chart"></param>
	''' <remarks></remarks>
	Public Sub ApplyTo(ByVal chart As Super2d3dGraph)
		Dim partial_refresh As Boolean

		partial_refresh = chart.AutoRefresh
		' AutoRefresh is held off while the properties are assigned. If it was already off,
		' RefreshChart is called at the end instead of restoring it.
		chart.AutoRefresh = False
		chart.Series = Me.arrSeries
		' Structures not touched since Reset are not assigned, so the chart keeps what it had
		' for them.
		If Me.tooltips_set Then chart.HotSpotTooltips = Me.arrToolTips
		If Me.colors_set Then chart.ItemColors = Me.arrColors
		If Me.itemsLegend_set Then chart.ItemsLegend = Me.arrItemsLegend
		If Me.seriesLineStyle_set Then chart.SeriesLineStyle = Me.arrSeriesLineStyle
		If Me.valuesCaptions_set Then chart.ValuesCaptions = Me.arrValuesCaptions

		If partial_refresh Then
			chart.AutoRefresh = True

		Else
			chart.RefreshChart()

		End If


	End Sub

	Public Property Series() As ArrayList()
		Get
			Return Me.arrSeries

		End Get
		Set(ByVal value As ArrayList())
			Me.arrSeries = value

		End Set
	End Property


	Public Property ToolTips() As ArrayList()
		Get
			Return Me.arrToolTips

		End Get
		Set(ByVal value As ArrayList())
			Me.arrToolTips = value

		End Set
	End Property

	Public Sub AddTask(ByVal startDate As Date, ByVal endDate As Date, ByVal percentageDone As Double)

		Me.arrSeries(Me.index).Add(New Object() {startDate, endDate, percentageDone})

	End Sub

	''' <summary>
	''' When the caller passes an existing Object array, that array itself is stored, so later
	''' changes to it show in the series.
	''' </summary>
	Public Sub AddTask(ByVal ParamArray taskData() As Object)

		Me.arrSeries(Me.index).Add(taskData)

	End Sub

	Public Sub AddPointsFromFile(ByVal file As String)
		' Parte copiada de un sitio seguramente
		' [Añade la posibilidad de acceder a una base de datos]
		Dim myConnectionString As String
		' Reads through the Jet OLE DB provider in read-only mode. The file must be an Excel
		' 8.0 workbook with a Sheet1 whose columns are named Series, X, Y and Z.
		myConnectionString = _
		"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & file & ";" & _
		"Mode=Read;Extended Properties=Excel 8.0;"


		Dim myConnection As New System.Data.OleDb.OleDbConnection(myConnectionString)
		Dim col As New Microsoft.VisualBasic.Collection()

		Dim mySQLquery As String = "SELECT Series, X, Y, Z FROM [Sheet1$]"

		Dim myCommand As New OleDb.OleDbCommand(mySQLquery, myConnection)
		Dim myDataReader As OleDb.OleDbDataReader = Nothing

		Dim serieIndex, last As Integer
		Dim x, y, z As Double
		Dim ex As Exception

		Try
		myConnection.Open()
		myDataReader = myCommand.ExecuteReader()

		Do While myDataReader.Read
			' A row whose cells fail to convert is skipped without notice. A fractional Series
			' value is rounded to the nearest integer, with halves going to even.
			Try
				serieIndex = myDataReader.GetValue(0)
				' Series numbers below 0 are collected but never read back, since the loop
				' below starts at 0.
				If serieIndex > last Then last = serieIndex

				x = myDataReader.GetValue(1)
				y = myDataReader.GetValue(2)
				z = myDataReader.GetValue(3)

				' Añade el dato a la colección temporal
				col.Add(New Double() {serieIndex, x, y, z})

			Catch ex

			End Try

		Loop

		Finally
			If myDataReader IsNot Nothing Then myDataReader.Close()
			myConnection.Close()
		End Try

		' Hasta aquí lo copiado


		' Recorre todas las series para generar el array con los tres datos x,y,z
		Dim i As Integer
		Dim orderdData() As Double
		' File series numbers are absolute series indexes, so points for series 0 join
		' whatever series 0 already holds. A gap such as 0 and 2 leaves series 1 empty. Row
		' order within a series is kept, since the collection is scanned once per series.
		For i = 0 To last
			' Crea series hasta que exista la serie i
			Do While Me.arrSeries.Length <= i
				' Series 0 is set aside so that an empty series 0 does not stop NewSerie.
				Dim serie0 As ArrayList = Me.arrSeries(0)
				Me.arrSeries(0) = Nothing
				Me.NewSerie()
				Me.arrSeries(0) = serie0
			Loop
			' Por cada serie, recorre todos los elementos de la colección recién generada
			For Each orderdData In col
				' Si el elemento en cuestión pertenece a la serie, lo añade al array
				If orderdData(0) = i Then
					Me.arrSeries(i).Add(New Double() {orderdData(1), orderdData(2), orderdData(3)})
				End If
			Next

		Next

	End Sub

	''' <summary>
	''' Añade a la última serie creada los dos puntos 3d que definen una línea
	''' </summary>
	''' <param name="x0"></param>
	''' <param name="y0"></param>
	''' <param name="z0"></param>
	''' <param name="x1"></param>
	''' <param name="y1"></param>
	''' <param name="z1"></param>
	''' <remarks></remarks>
	Public Sub AddLine(ByVal x0 As Double, ByVal y0 As Double, ByVal z0 As Double, _
					   ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double)

		Me.AddPoint(x0, y0, z0)
		Me.AddPoint(x1, y1, z1)

	End Sub

	''' <summary>
	''' Con esta versión "tolerante a fallos", convertimos a double de acuerdo con
	''' las opciones del programador
	''' </summary>
	''' <param name="value"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ConvToDouble(ByVal value As Object) As Double

		' Nothing and DBNull become 0. Val reads only the leading numeric part and always uses
		' a dot as the decimal separator, so "12abc" gives 12, "1,5" gives 1, and text without
		' a number gives 0.
		If IsDBNull(value) Or IsNothing(value) Then Return 0
		Return Val(value)

	End Function

	''' <summary>
	''' Añade puntos al gráfico a partir de los datos contenidos en un objeto del tipo DataGridView.
	''' Indicar en el parámetro DataSourceMode el esquema a seguir para obtener los datos de la grid.
	''' </summary>
	''' <param name="dataSource">El objeto origen de datos a partir del cual se añadirán puntos.</param>
	''' <param name="dataSourceMode">Define el esquema a seguir para obtener los datos de la grid</param>
	''' <remarks></remarks>
	Public Sub AddDataFromSource(ByVal dataSource As Object, ByVal dataSourceMode As DATASOURCE_SCHEME)

		' Dispatch is on the exact type name, so a class derived from DataGridView is
		' rejected.
		Select Case dataSource.GetType.Name
			Case "DataGridView"
				Dim grid As DataGridView

				grid = CType(dataSource, DataGridView)
				Select Case dataSourceMode

					Case DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS
						Dim r, c As Integer
						Dim x, y, z As Double

						' Each visible row becomes a series, with x from the column header, z
						' from the row header and y from the cell. Hidden rows and columns and
						' the new-row placeholder are skipped.
						For r = 0 To grid.Rows.Count - 1
							If grid.Rows(r).Visible And r <> grid.NewRowIndex Then
								Me.NewSerie()
								For c = 0 To grid.Columns.Count - 1
									If grid.Columns(c).Visible Then
										x = Me.ConvToDouble(grid.Columns(c).HeaderCell.Value)
										z = Me.ConvToDouble(grid.Rows(r).HeaderCell.Value)
										y = Me.ConvToDouble(grid.Rows(r).Cells(c).Value)

										Me.AddPoint(x, y, z)
									End If
								Next
							End If

						Next

					Case DATASOURCE_SCHEME.CELL_VALUES
						Dim c, r As Integer
						' Each visible column becomes a series of plain values, one per
						' visible row, and grid(c, r) is indexed column first. Cells are
						' converted implicitly rather than by ConvToDouble, so a Nothing cell
						' gives 0, while DBNull or non-numeric text throws.
						For c = 0 To grid.Columns.Count - 1
							If grid.Columns(c).Visible Then
								Me.NewSerie()
								For r = 0 To grid.Rows.Count - 1
									If grid.Rows(r).Visible And r <> grid.NewRowIndex Then
										' Interpretamos que toda fila que se agrande es un punto
										Me.AddValue(grid(c, r).Value)
									End If
								Next
							End If

						Next

					' Any other scheme adds nothing and raises no error.
					Case Else
						' No existen otras opciones contemplados
				End Select

			Case Else
				Throw New Exception("Data source object not supported (yet).")
		End Select

	End Sub

End Class
