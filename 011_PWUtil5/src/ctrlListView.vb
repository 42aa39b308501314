''' -------------------------------------------------------------------------------------------------------
''' <summary>
''' Implementiert einen besseren Listview, welcher 
''' 1. die Spaltenbreite der letzten 
''' 2. und eine Sortierfunktion für ein simples Sortiere bietet.
''' </summary>
''' <remarks>
''' sortiert werden alle Spalten als Zeichenfolgen
''' </remarks>
''' --------------------------------------------------------------------------------------------------------
Partial Public Class ctrlListView

#Region " Klasse Listviewcomperer "
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Comparer um Listview sortieren zu können.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Class ListViewItemComparer
        Implements IComparer

        ''' <summary>
        ''' This is a zero-based subitem index. Index 0 is the item's own text.
        ''' </summary>
        Dim col As Integer ' Spalte welche sortiert werden soll, wenn listview zur sortierung beauftrag wird
        ''' -------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstrukter mit Initialisierungswert für Spaltenindex zur sortierung = 0
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------------------------------
        Public Sub New()
            'Defaultconstrukt
            col = 0
        End Sub

        ''' -------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Konstrukter mit definiertem Initialwired für Spaltenindex zur Sortierung.
        ''' </summary>
        ''' <param name="column">gibt an nach welcher spalte sich die einträge sortieren</param>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------------------------------
        Public Sub New(ByVal column As Integer)
            'Konstruktor mit einstellung der zu vergleichenden spalte
            col = column
        End Sub

        ''' -------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Beschreibung für lokale Prozedur in einer Codezeile
        ''' </summary>
        ''' <param name="x">Listviewitem zu vergleichen</param>
        ''' <param name="y">Listviewitem zu vergleichen</param>
        ''' <returns>Integer</returns>
        ''' <remarks>
        ''' </remarks>
        ''' --------------------------------------------------------------------------------------------------------
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
           Implements System.Collections.IComparer.Compare

            ' Items with too few subitems keep "", so they sort as empty text. For example, col 3
            ' on an item with 2 subitems compares "".
            Dim ptItemX As String = ""
            Dim ptItemY As String = ""

            With DirectCast(x, ListViewItem)
                If .SubItems.Count > col Then
                    ptItemX = .SubItems(col).Text
                End If
            End With
            With DirectCast(y, ListViewItem)
                If .SubItems.Count > col Then
                    ptItemY = .SubItems(col).Text
                End If
            End With

            ' The direction is read from the ListView that holds x, so both items must belong to a
            ' ListView. Descending order just negates the comparison.
            If DirectCast(x, ListViewItem).ListView.Sorting = SortOrder.Descending Then
                Return -(String.Compare(ptItemX, ptItemY))
            End If
            ' All columns compare as culture-aware text, so "10" sorts before "9".
            Return String.Compare(ptItemX, ptItemY)
        End Function
    End Class
#End Region


    ' -------------------------------------------------------------------------------------------------------
    ' Variables
    ' -------------------------------------------------------------------------------------------------------
    Private m_SortedColumn As Integer = -1


#Region "Methods"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Sortierung des Listviews durchführen
    ''' </summary>
    ''' <param name="column">index der Spalte</param>
    ''' <param name="newsort">Sortierrichtung welche einzustellen ist (optinal)</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Sub Sorter(ByVal column As Integer, Optional ByVal newsort As SortOrder = SortOrder.None)
        With Me
            ' Sorting the same column again toggles the direction unless one is given. A new
            ' column starts Ascending.
            If (column = m_SortedColumn) Then
                ' wenn dieselbe spalte noch mal sortiert wir schauen wir nach was zu machen ist. 
                If (newsort = SortOrder.None) Then
                    ' Both None and Descending move to Ascending here.
                    If (.Sorting = SortOrder.Ascending) Then
                        .Sorting = SortOrder.Descending
                    Else
                        .Sorting = SortOrder.Ascending
                    End If
                Else
                    .Sorting = newsort
                End If
            Else
                ' der alte Listview wird neu sortiert
                m_SortedColumn = column
                If (newsort = SortOrder.None) Then
                    .Sorting = SortOrder.Ascending
                Else
                    .Sorting = newsort
                End If
            End If
            ' A new comparer is set on every call, so the column index always matches
            ' m_SortedColumn.
            .ListViewItemSorter = New ListViewItemComparer(column)

            'Listview nach kreterien sortieren
            .Sort()
        End With ' Me
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Übertsczt Suspend Layout des Items so, dass Sorter = nothing gesetzt wird.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Overloads Sub SuspendLayout()
        ' Clearing the sorter stops sorting while items are changed. Because this is Overloads and
        ' not Overrides, a call made through a Control reference skips it.
        MyBase.SuspendLayout()
        ListViewItemSorter = Nothing
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Überschreibt  ResumeLayout mit dem Ziel die Sortierung neu durchzuführen.
    ''' </summary>
    ''' <param name="performlayout">Not used</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Overloads Sub ResumeLayout(ByVal performlayout As Boolean)
        MyBase.ResumeLayout(performlayout)
        ' The value -1 means no column was ever sorted, so nothing is restored.
        If (m_SortedColumn >= 0) Then
            Dim sortId As Integer = m_SortedColumn
            ' The reset makes Sorter treat the column as new, so it sorts in the current direction
            ' rather than toggling.
            m_SortedColumn = -1
            Sorter(sortId, Sorting)
        End If
    End Sub
#End Region

#Region "Construct / Destruct"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.new()

        'Aufruf ist für windows designer erfordrlich.
        InitializeComponent()
    End Sub
#End Region

#Region "Event"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' überschreibt Listview onresize sowie so, dass die letzte spalte immer verteilt wird.
    ''' </summary>
    ''' <param name="e">Data for resize event.</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        ' A width of -2 makes the last column fill the remaining client width.
        With Me
            'Sollten Elemente vorhanden sein
            If (.Columns.Count > 0) Then
                'wird die letzte Spalte so behandelt, dass diese immer ihre Breite an den confreame anpasst.
                .Columns(.Columns.Count - 1).Width = -2
            End If 'If (.Columns.Count > 0)..
        End With 'Me
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' überschreibt die Funktion  ColumnClick des Listviews
    ''' </summary>
    ''' <param name="e">colums click data</param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        ' Repeated clicks on one header toggle the direction through Sorter.
        MyBase.OnColumnClick(e)
        Sorter(e.Column)
    End Sub

#End Region
End Class
