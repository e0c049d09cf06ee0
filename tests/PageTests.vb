Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Xunit

' Runs against the site that ./start serves.
Public Class PageTests
    ''' <summary>
    ''' Climbs four folders from the test output to the XML library the page is built from.
    ''' </summary>
    Shared ReadOnly Library As String = AppContext.BaseDirectory & "../../../../src/config/tvseries.xml"

    Shared Function Page() As String
        Return New HttpClient().GetStringAsync("http://127.0.0.1:8080/").Result
    End Function

    <Fact>
    Sub EveryMediaIsATileInOrder()
        ' One pattern per media in document order, requiring its tag class, zero-based position as
        ' id, cover path and title.
        Dim tiles = XDocument.Load(Library).Root.Elements("media").Select(Function(m, i) $"mix {m.<info>.<tag>.Value}"">.*?""l/\?id={i}"".*?""\.\./res/{m.<info>.<cover>.Value}"".*?<h2>{m.<info>.<title>.Value}</h2>")
        ' Lazy gaps force the tiles to appear in library order, and the lookahead fails if another
        ' project-item follows the last tile.
        Assert.Matches("(?s)" & String.Join(".*?", tiles) & "(?!.*project-item)", Page())
    End Sub

    <Fact>
    Sub FiltersPairTagdWithTags()
        Dim common = XDocument.Load(Library).Root.<common>
        Dim filters = common.<tagd>.Zip(common.<tags>, Function(d, s) $"<li class=""filter"" data-filter=""{d.Value}""><span>{s.Value}</span></li>")
        ' Zip pairs each tagd with the tags at the same position and drops extras from the longer
        ' list.
        Assert.Contains(String.Concat(filters) & "</ul>", Page())
    End Sub

    <Fact>
    Sub RowsHoldThreeTilesAndCloseOnce()
        Dim sample = File.ReadAllText(Library)
        Try
            For Each n In {3, 4}
                Dim doc = XDocument.Parse(sample)
                Dim media = doc.Root.<media>.First()
                doc.Root.<media>.Remove()
                ' With n copies of the first media, rows are n/3 rounded up: 3 gives 1 and 4 gives
                ' (4+2)\3 = 2.
                doc.Root.Add(Enumerable.Repeat(media, n))
                doc.Save(Library)
                Dim p = Page()
                Assert.Equal((n + 2) \ 3, Regex.Matches(p, "class=""row""").Count)
                Assert.Equal(Regex.Matches(p, "<div").Count, Regex.Matches(p, "</div>").Count)
            Next
        Finally
            ' Restores the original library text even when an assertion fails.
            File.WriteAllText(Library, sample)
        End Try
    End Sub
End Class
