''' <summary>
''' Supplies IComparer implementations that decide sort order for report configuration objects, data
''' rows and strings. ReportCharacter items rank by orderIndex or by totalIndex, and one variant
''' first puts characters with a larger isTotal ahead before using totalIndex; ReportCountItem items
''' rank by orderIndex. DataRowOrder and DatatableOrder share one column-driven algorithm, typed for
''' DataRow and for Object: they walk a configured column list in priority order, skip count-item
''' columns, and let a class's ReportCharacter list switch single columns to descending.
''' FilterOrderCompare orders plain strings.
''' </summary>
Public Class CharacterOrder
	Implements IComparer
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		Dim nodeX As ReportCharacter
		Dim nodeY As ReportCharacter
		' x and y must hold ReportCharacter instances; the implicit conversion from Object fails
		' for any other type.
		nodeX = x
		nodeY = y

		Dim vX As Integer
		Dim vY As Integer
		vX = nodeX.orderIndex
		vY = nodeY.orderIndex

		'按照VALUE排序
		If vX = vY Then
			Return 0
		Else
			' Explicit branches yield only -1, 0 or 1: orderIndex 3 against 7 returns -1, so the
			' item with 3 sorts first; equal indexes return 0 and their final relative order is
			' left to the sorting routine.
			If vX > vY Then
				Return 1
			Else
				Return -1
			End If
		End If
	End Function
End Class

   Public Class CountItemOrder
       Implements IComparer
       Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
           Dim nodeX As ReportCountItem
           Dim nodeY As ReportCountItem
           ' Same ascending orderIndex rule as CharacterOrder, but both arguments must be
           ' ReportCountItem instances.
           nodeX = x
           nodeY = y

           Dim vX As Integer
           Dim vY As Integer
           vX = nodeX.orderIndex
           vY = nodeY.orderIndex

           '按照VALUE排序
           If vX = vY Then
               Return 0
           Else
               If vX > vY Then
                   Return 1
               Else
                   Return -1
               End If
           End If
       End Function
   End Class

Public Class CharacterTotalOrder
	Implements IComparer
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		Dim nodeX As ReportCharacter
		Dim nodeY As ReportCharacter
		nodeX = x
		nodeY = y

		Dim vX As Integer
		Dim vY As Integer
           ' Ranks by totalIndex instead of orderIndex, still ascending.
           vX = nodeX.totalIndex
           vY = nodeY.totalIndex

		'按照VALUE排序
		If vX = vY Then
			Return 0
		Else
			If vX > vY Then
				Return 1
			Else
				Return -1
			End If
		End If
	End Function
End Class

Public Class CharacterTotalCheckedAndTotalOrder
	Implements IComparer
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
           Dim nodeX As ReportCharacter
           Dim nodeY As ReportCharacter
           nodeX = x
           nodeY = y

           Dim cX As Integer
           Dim cY As Integer

           ' isTotal is compared first and the larger value sorts earlier: with A (isTotal 1,
           ' totalIndex 5) and B (isTotal 0, totalIndex 1), cX 1 > cY 0 returns -1, so A precedes
           ' B despite its larger totalIndex.
           cX = nodeX.isTotal
           cY = nodeY.isTotal
           '按照是否汇总排序
           If cX <> cY Then
               If cX > cY Then
                   Return -1
               Else
                   Return 1
               End If
           End If

           '按照顺序号排序
           Dim vX As Integer
           Dim vY As Integer
		' Only when isTotal matches does totalIndex decide, in ascending order.
		vX = nodeX.totalIndex
		vY = nodeY.totalIndex

		If vX = vY Then
			Return 0
		Else
			If vX > vY Then
				Return 1
			Else
				Return -1
			End If
		End If
	End Function
End Class


''' <summary>
''' DataRow排序类
''' </summary>
''' <remarks></remarks>
Public Class DataRowOrder
	Implements IComparer(Of DataRow)

	''' <summary>
	''' Column names in priority order; the first column where two rows differ decides the result.
	''' </summary>
	Private m_colColumnOrder As Collection
       ''' <summary>
       ''' Count-item columns, looked up by key and never used as sort columns.
       ''' </summary>
       Private m_colCountItem As Collection
       ''' <summary>
       ''' Maps a class name to its ReportCharacter list, which supplies per-column ascending flags.
       ''' </summary>
       Private m_dicCharacter As Generic.Dictionary(Of String, ArrayList)
       ''' <summary>
       ''' Picks the list in m_dicCharacter; an empty or unknown name leaves every column ascending.
       ''' </summary>
       Private m_classname As String
       Public Sub New(ByVal colColumnOrder As Collection, ByVal colCountItem As Collection, ByVal classname As String, ByVal dicCharacter As Generic.Dictionary(Of String, ArrayList))
           m_colColumnOrder = colColumnOrder
           m_colCountItem = colCountItem
           m_classname = classname
           m_dicCharacter = dicCharacter
       End Sub

	''' <summary>
	''' With no column order every pair compares equal and 0 is returned.
	''' </summary>
	Public Function Compare(ByVal x As DataRow, ByVal y As DataRow) As Integer Implements IComparer(Of DataRow).Compare
		Dim nodeX As DataRow
		Dim nodeY As DataRow
		'按照指定的列号排序

		If Not m_colColumnOrder Is Nothing Then
			nodeX = x
			nodeY = y
			Dim pColumnName As String
			For Each pColumnName In m_colColumnOrder
                   ' Collection.Contains tests keys, so count-item columns are matched by the key
                   ' they were stored under; m_colCountItem must not be Nothing once a column
                   ' order is set.
                   If m_colCountItem.Contains(pColumnName) Then
                       Continue For
                   End If
                   ' Only x's table schema is checked, so both rows must come from tables with the
                   ' same columns.
                   If nodeX.Table.Columns.Contains(pColumnName) Then
                       ' If either cell is DBNull the column is skipped and the next column
                       ' decides.
                       If Not IsDBNull(nodeX(pColumnName)) AndAlso Not IsDBNull(nodeY(pColumnName)) Then

                           '指定单值排序
                           If Not m_classname Is Nothing AndAlso m_classname.Length > 0 AndAlso Not m_dicCharacter Is Nothing AndAlso m_dicCharacter.ContainsKey(m_classname) Then
                               Dim listCharacter As ArrayList = m_dicCharacter.Item(m_classname)
                               ' A matching character with ascending 0 reverses the comparison for
                               ' this column; on equal values, or a non-zero flag, control falls
                               ' through to the ascending comparison below, which returns nothing
                               ' for equal values and moves to the next column.
                               For Each pmodelCharacter As ReportCharacter In listCharacter
                                   If pmodelCharacter.characterName = pColumnName Then
                                       If pmodelCharacter.ascending = 0 Then
                                           ' Columns whose name contains 楼层归属 go through CInt so
                                           ' they compare numerically, e.g. string cells "10" and
                                           ' "9" compare as 10 > 9 rather than by text.
                                           If pColumnName.Contains("楼层归属") Then
                                               If CInt(nodeX(pColumnName)) > CInt(nodeY(pColumnName)) Then
                                                   Return -1
                                               ElseIf CInt(nodeX(pColumnName)) < CInt(nodeY(pColumnName)) Then
                                                   Return 1
                                               End If
                                           Else
                                               ' Other columns use late-bound Object comparison, so
                                               ' the cells' runtime types decide how they compare.
                                               If nodeX(pColumnName) > nodeY(pColumnName) Then
                                                   Return -1
                                               ElseIf nodeX(pColumnName) < nodeY(pColumnName) Then
                                                   Return 1
                                               End If
                                           End If
                                       End If
                                   End If
                               Next
                           End If

                           If pColumnName.Contains("楼层归属") Then
                               If CInt(nodeX(pColumnName)) > CInt(nodeY(pColumnName)) Then
                                   Return 1
                               ElseIf CInt(nodeX(pColumnName)) < CInt(nodeY(pColumnName)) Then
                                   Return -1
                               End If
                           Else
                               If nodeX(pColumnName) > nodeY(pColumnName) Then
                                   Return 1
                               ElseIf nodeX(pColumnName) < nodeY(pColumnName) Then
                                   Return -1
                               End If
                           End If
                       End If
                   End If
               Next
		End If
		' Reached when every usable column ties or the column order is Nothing.
		Return 0
	End Function
End Class

Public Class DatatableOrder
	Implements IComparer
	Private m_colColumnOrder As Collection
	Private m_colCountItem As Collection
	Private m_dicCharacter As Generic.Dictionary(Of String, ArrayList)
       Private m_classname As String
       Public Sub New(ByVal colColumnOrder As Collection, ByVal colCountItem As Collection, ByVal classname As String, ByVal dicCharacter As Generic.Dictionary(Of String, ArrayList))
           m_colColumnOrder = colColumnOrder
           m_colCountItem = colCountItem
           m_classname = classname
           m_dicCharacter = dicCharacter
       End Sub
       ''' <summary>
       ''' Same algorithm as DataRowOrder.Compare for the non-generic IComparer; x and y must be
       ''' DataRow instances.
       ''' </summary>
       Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		Dim nodeX As DataRow
		Dim nodeY As DataRow
		'按照指定的列号排序

		If Not m_colColumnOrder Is Nothing Then
			nodeX = x
			nodeY = y
			Dim pColumnName As String
			For Each pColumnName In m_colColumnOrder
                   ' As in DataRowOrder, m_colCountItem is queried by key for each column and must
                   ' not be Nothing here.
                   If m_colCountItem.Contains(pColumnName) Then
                       Continue For
                   End If
                   If nodeX.Table.Columns.Contains(pColumnName) Then
                       If Not IsDBNull(nodeX(pColumnName)) AndAlso Not IsDBNull(nodeY(pColumnName)) Then
                           '指定单值排序
                           If Not m_classname Is Nothing AndAlso m_classname.Length > 0 AndAlso Not m_dicCharacter Is Nothing AndAlso m_dicCharacter.ContainsKey(m_classname) Then
                               Dim listCharacter As ArrayList = m_dicCharacter.Item(m_classname)
                               For Each pmodelCharacter As ReportCharacter In listCharacter
                                   If pmodelCharacter.characterName = pColumnName Then
                                       If pmodelCharacter.ascending = 0 Then
                                           ' Descending override: for a matching character with
                                           ' ascending 0, the larger value sorts first; ties fall
                                           ' through to the ascending block.
                                           If pColumnName.Contains("楼层归属") Then
                                               If CInt(nodeX(pColumnName)) > CInt(nodeY(pColumnName)) Then
                                                   Return -1
                                               ElseIf CInt(nodeX(pColumnName)) < CInt(nodeY(pColumnName)) Then
                                                   Return 1
                                               End If
                                           Else
                                               If nodeX(pColumnName) > nodeY(pColumnName) Then
                                                   Return -1
                                               ElseIf nodeX(pColumnName) < nodeY(pColumnName) Then
                                                   Return 1
                                               End If
                                           End If
                                       End If
                                   End If
                               Next
                           End If

                           ' Default ascending comparison, numeric for 楼层归属 columns and late-bound
                           ' for others.
                           If pColumnName.Contains("楼层归属") Then
                               If CInt(nodeX(pColumnName)) > CInt(nodeY(pColumnName)) Then
                                   Return 1
                               ElseIf CInt(nodeX(pColumnName)) < CInt(nodeY(pColumnName)) Then
                                   Return -1
                               End If
                           Else
                               If nodeX(pColumnName) > nodeY(pColumnName) Then
                                   Return 1
                               ElseIf nodeX(pColumnName) < nodeY(pColumnName) Then
                                   Return -1
                               End If
                           End If
                       End If
                   End If
               Next
		End If
		Return 0
	End Function
End Class

Public Class FilterOrderCompare
	Implements IComparer
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		
		Dim nodeX As String
		Dim nodeY As String
		' x and y must be strings or convertible to String by implicit conversion.
		nodeX = x
		nodeY = y

		Dim vX As String
		Dim vY As String
		vX = nodeX
		vY = nodeY

		'按照VALUE排序
		If vX = vY Then
			Return 0
		Else
			If vX > vY Then
				Return 1
			Else
				Return -1
			End If
		End If


	End Function
End Class
