Imports System.IO
Imports System.Reflection
Imports System.Xml

Public Class StartTests
    <Fact>
    Public Sub LOADHDSTART_loads_the_listed_DLLs_that_exist_and_skips_the_others()
        Dim s As New CalbeTor.Setting
        ' GetALLdll gives the DLL paths that LoadHD is listed to load.
        Dim listed = s.GetALLdll()
        ' Dynamic assemblies are skipped because they have no file location; the rest are the full
        ' paths already loaded before LoadHD runs.
        Dim before = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic).Select(Function(a) Path.GetFullPath(a.Location)).ToList()
        ' One that no other part references (dalbeno, obmelia, valrirel and jaldalor are): Mono keeps a failed
        ' load of a referenced one, and the later tests that use it would fail.
        Dim skipped = listed.First(Function(p) IO.File.Exists(p) AndAlso Not before.Contains(Path.GetFullPath(p)) AndAlso Not {"dalbeno.dll", "obmelia.dll", "valrirel.dll", "jaldalor.dll"}.Contains(Path.GetFileName(p)))
        ' Renaming the chosen DLL makes it a listed file that does not exist, and the Finally
        ' below puts it back even when the test fails.
        IO.File.Move(skipped, skipped & ".away")
        Try
        WithSettingFile(Sub()
                            Dim d = XDocument.Load(SettingFile)
                            ' Removing PCLP lets its return to 1 show that the defaults step after
                            ' the loading was reached.
                            d.Root.Element("Page26").Attribute("PCLP").Remove()
                            d.Save(SettingFile)
                            s.LoadHD()
                            ' The defaults after the loading ran, so no listed DLL stopped it.
                            Assert.Equal("1", Value("/Setting/Page26/@PCLP"))
                        End Sub)
        Finally
            IO.File.Move(skipped & ".away", skipped)
        End Try
        ' The moved DLL is back by now, so it exists again. The p <> skipped check is what
        ' requires it to be left unloaded, while every other listed file that exists must be
        ' loaded.
        Dim loaded = AppDomain.CurrentDomain.GetAssemblies().Where(Function(a) Not a.IsDynamic).Select(Function(a) Path.GetFullPath(a.Location)).ToList()
        For Each p In listed
            Assert.Equal(p <> skipped AndAlso IO.File.Exists(p), loaded.Contains(Path.GetFullPath(p)))
        Next
    End Sub

    <Fact>
    Public Sub Exxmle_adds_a_missing_attribute_and_keeps_a_stored_one()
        WithSettingFile(Sub()
                            Dim d = XDocument.Load(SettingFile)
                            d.Root.Element("Page24").Attribute("Spacing").Remove()
                            ' Count is stored as 7, unlike the 10 offered below, so keeping it is
                            ' visible.
                            d.Root.Element("Page24").SetAttributeValue("Count", "7")
                            d.Save(SettingFile)
                            Dim s As New CalbeTor.Setting
                            ' Exxmle fills Spacing, which is missing, with 100 and leaves the
                            ' stored Count alone.
                            s.Exxmle("Page24", "Spacing", "100")
                            s.Exxmle("Page24", "Count", "10")
                            Assert.Equal("100", Value("/Setting/Page24/@Spacing"))
                            Assert.Equal("7", Value("/Setting/Page24/@Count"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub REHDSET_writes_the_defaults_under_Setting()
        WithSettingFile(Sub()
                            Dim s As New CalbeTor.Setting
                            ' Non-default values are saved first so that seveset's overwriting is
                            ' visible in the asserts.
                            s.save("/Setting/Home/@Pal", "4")
                            s.save("/Setting/Page21/@Name", "mine")
                            s.seveset()
                            Assert.Equal("Setting", XDocument.Load(SettingFile).Root.Name.LocalName)
                            Assert.Equal("1", Value("/Setting/Home/@Pal"))
                            Assert.Equal("门套", Value("/Setting/Page21/@Name"))
                            Assert.Equal("-0.1", Value("/Setting/Page6/Deepen/@Value1"))
                            Assert.Equal("", Value("/Setting/Page24/@Count"))
                        End Sub)
    End Sub

    <Fact>
    Public Sub Form1_pages_forward_from_6_to_1()
        WithSettingFile(Sub()
                            Dim s As New CalbeTor.Setting
                            ' Starting on page 6, one step forward must wrap round to page 1.
                            s.save("/Setting/Home/@Pal", "6")
                            Using f As New CalbeTor.Form1
                                f.Show()
                                ' Because rightm is private, it is invoked by reflection; an
                                ' exception inside it would surface wrapped in a
                                ' TargetInvocationException.
                                GetType(CalbeTor.Form1).GetMethod("rightm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
                                Assert.Equal("1", Value("/Setting/Home/@Pal"))
                            End Using
                        End Sub)
    End Sub
End Class
