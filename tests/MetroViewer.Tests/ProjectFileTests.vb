Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Xunit

''' <summary>
''' WPF can't be loaded here, so these read the program's files as the windows use them.
''' </summary>
Public Class ProjectFileTests
    ''' <summary>
    ''' Five levels up from the test output folder reaches the folder holding src and stubs,
    ''' assuming output like tests/MetroViewer.Tests/bin/Debug/&lt;framework&gt;.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", ".."))
    Private Shared ReadOnly Src As String = Path.Combine(Root, "src")
    Private Shared ReadOnly Xaml As XNamespace = "http://schemas.microsoft.com/winfx/2006/xaml"

    ''' <summary>
    ''' The language index each Case of a window's SetLanguageDictionary maps to a translation file.
    ''' </summary>
    Private Shared Function LanguageMap(fileName As String) As SortedDictionary(Of Integer, String)
        Dim map As New SortedDictionary(Of Integer, String)
        Dim code As String = File.ReadAllText(Path.Combine(Src, fileName))
        ' The Uri assignment must follow the Case line after only whitespace, so any other
        ' statement between them drops that index.
        For Each m As Match In Regex.Matches(code, "Case (\d+)[^\n]*\s+\w+\.Source = New Uri\(""Translations/(\w+)\.xaml""")
            ' A repeated index keeps the last file matched.
            map(CInt(m.Groups(1).Value)) = m.Groups(2).Value
        Next
        Return map
    End Function

    <Fact>
    Public Sub EveryLanguageMergesADictionaryHoldingEveryKey()
        ' Only string literals passed to FindResource in the top-level .vb files of src are
        ' collected.
        Dim keys = Directory.GetFiles(Src, "*.vb").
            SelectMany(Function(f) Regex.Matches(File.ReadAllText(f), "FindResource\(""(\w+)""\)").Select(Function(m) m.Groups(1).Value)).
            Distinct().ToList()
        Dim main = LanguageMap("MainWindow.xaml.vb")
        ' Exactly indices 0 through 7 must be mapped; the sorted keys make order part of the
        ' check.
        Assert.Equal(Enumerable.Range(0, 8), main.Keys)
        ' Both windows must map every index to the same file.
        Assert.Equal(main, LanguageMap("Feedback.xaml.vb"))
        For Each language In main.Values
            Dim dictionary = XDocument.Load(Path.Combine(Src, "Translations", language & ".xaml"))
            ' Every top-level element needs an x:Key, or reading its value throws.
            Dim defined = dictionary.Root.Elements().Select(Function(e) e.Attribute(Xaml + "Key").Value)
            ' Keys used in code but missing from a dictionary fail; unused extra keys pass.
            Assert.Empty(keys.Except(defined))
        Next
    End Sub

    <Fact>
    Public Sub SettingsListsTheLanguagesInTheOrderTheWindowsMapThem()
        Dim settings = XDocument.Load(Path.Combine(Src, "Settings.xaml"))
        ' Single fails on zero or several elements with that name.
        Dim list = settings.Descendants().Single(Function(e) CStr(e.Attribute(Xaml + "Name")) = "ComboBox_Languages")
        Dim items = list.Elements().Select(Function(e) CStr(e.Attribute("Content")))
        ' Items are compared by position, so item i must carry the file name mapped to index i.
        Assert.Equal(LanguageMap("MainWindow.xaml.vb").Values, items)
    End Sub

    <Fact>
    Public Sub UpdateFeedStandInNamesTheBuiltVersion()
        Dim built As Version = AssemblyName.GetAssemblyName(Path.Combine(Src, "bin", "Debug", "net48", "MetroViewer.exe")).Version
        For Each fileName In {"MainWindow.xaml.vb", "Settings.xaml.vb"}
            ' The path after the host of the quoted https URL ending in latest.xml is looked up
            ' under stubs.
            Dim feed As Match = Regex.Match(File.ReadAllText(Path.Combine(Src, fileName)), """https://[^/""]+/([^""]+latest\.xml)""")
            Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit}
            Dim xmlDoc As New XmlDocument()
            Using reader As XmlReader = XmlReader.Create(Path.Combine(Root, "stubs", feed.Groups(1).Value), readerSettings)
                xmlDoc.Load(reader)
            End Using
            ' Text of the first child of the last latest element under the version root.
            Dim latest As String = xmlDoc.SelectNodes("/version/latest").Cast(Of XmlNode)().Last().ChildNodes.Item(0).InnerText
            Assert.Equal("v" & built.ToString(), latest)
        Next
    End Sub
End Class
