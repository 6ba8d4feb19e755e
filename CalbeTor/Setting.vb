' Runs plugin startup inside AutoCAD and manages the plugin's XML settings. The LOADHDSTART
' command checks a hardware key through the D8 wrapper, loads a fixed set of companion assemblies
' from the plugin folder, and then fills in any default attributes that are missing from
' setting.xml. setting.xml sits beside the executing assembly. REHDSET rewrites it with a full
' default tree, Exxmle adds single attributes only where they are absent, and save and
' GETSETstring write and read values by XPath. Template .HDP files in the template subfolder are
' not loaded directly: each template method passes the template and the Buckle\Buckle2 folder to
' HDkeyen.HDXL, works on the file path it returns, and normally deletes that file afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports CalbeTor.SoftKey

Public Class Setting
    Public m_devicenotify As DeviceNotify
    ''' <summary>
    ''' Error code from the most recent key call made in mytest, where 0 means success. Each step
    ''' overwrites it, so after an early return it holds the code of the step that stopped mytest.
    ''' </summary>
    Public LastErr1 As Integer
    ''' <summary>
    ''' Handed to FindD8 first and then to every later key call in LoadHD and mytest, so all of
    ''' those calls address the same key.
    ''' </summary>
    Dim KeyPath As String
    ''' <summary>
    ''' One D8 instance per Setting object, shared by LoadHD and mytest.
    ''' </summary>
    Dim mD8 As New D8

    ''' <summary>
    ''' Startup command, and the order of its steps matters: the key step runs first, then each
    ''' companion assembly is loaded, then defaults are merged into setting.xml. The whole body sits
    ''' in one Try with an empty Catch, so an exception in an earlier step silently skips every
    ''' later step.
    ''' </summary>
    <CommandMethod("LOADHDSTART")>
    Public Sub LoadHD()
        ' Plugin folder; HD.BIN is written here, and GetALLdll builds its module paths from the
        ' same folder.
        Dim LOADHD As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Try
            ' VB's And does not short-circuit, so mytest(5, 3, ...) is called even when FindD8
            ' returns a nonzero code. mytest yields 0 both when one of its key calls fails and
            ' when the key's own result is 0.
            If mD8.FindD8(0, "FC8BAF85E30E187B", KeyPath) = 0 And mytest(5, 3, KeyPath) = 0 Then
                ' Open, download and close must stay in this order and use the same KeyPath. The
                ' bin file lands in the plugin folder as HD.BIN.
                mD8.OpenKey("FC8BAF85E30E187B", KeyPath)
                mD8.DownLoadBinFile(True, IO.Path.Combine(LOADHD, "HD.BIN"), KeyPath)
                mD8.CloseKey(KeyPath)
            End If
            ' Paths come from GetALLdll. A file that does not exist is skipped, and a file that
            ' fails to load only writes a console line, so one bad module does not stop the
            ' others.
            Dim dllpath() = GetALLdll()
            For Each path In dllpath
                If IO.File.Exists(path) Then
                    Try
                        ' LoadFrom loads the assembly into the current process. Running the
                        ' command again with the same path returns the assembly that is already
                        ' loaded.
                        System.Reflection.Assembly.LoadFrom(path)
                    Catch loadEx As Exception
                        Console.WriteLine($"模块加载错误: {loadEx.Message}")
                    End Try
                End If
            Next

            '初始化设置文件
            Exxmle("Page21", "Name", "模版一")
            ' Each Exxmle call loads and saves setting.xml on its own and adds the attribute only
            ' when it is absent, so values already in the file are kept. REHDSET writes Page21
            ' Name as 门套, so 模版一 is used only when Name is missing entirely.
            Exxmle("Page21", "Pcount", "2")
            Exxmle("Page21", "ComboBox1", "0")
            Exxmle("Page21", "ComboBox2", "0")
            Exxmle("Home/Module4", "ComboBox1", "0")
            Exxmle("Home/Module4", "Usetable", "0")
            Exxmle("Home/Module4", "Table", "0")
            ' REHDSET writes Page24 Count and Spacing as empty strings. Because those attributes
            ' then exist, the 10 and 100 here never replace them.
            Exxmle("Page24", "Path", "")
            Exxmle("Page24", "Count", "10")
            Exxmle("Page24", "Spacing", "100")

            Exxmle("Page6", "lineDZ", "0")
            Exxmle("Page13", "Haha", "0")
            ' Ensures Home/@HDparameters exists. The HDparameters command depends on this because
            ' save only changes a node that is already there.
            Exxmle("Home", "HDparameters", "0")
            '多边形
            Exxmle("Page19", "R", "0")
            Exxmle("Page19", "Length", "100")
            Exxmle("Page19", "Width", "100")
            Exxmle("Page19", "Value1", "10")
            Exxmle("Page19", "Value2", "10")
            Exxmle("Page19", "Value3", "5")
            Exxmle("Page19", "CC", "0.5")
            Exxmle("Page19", "Type", "1")
            Exxmle("Page19", "EX", "0")
            Exxmle("Page19", "Path", "")
            ' Nopc defaults to empty here but to 0 in REHDSET; whichever value was written first
            ' stays.
            Exxmle("Page19", "Nopc", "")
            Exxmle("Page19", "Thickness", "1")
            ' REHDSET writes Value4 as 5; this 0 applies only to files that lack the attribute.
            Exxmle("Page19", "Value4", "0")

            Exxmle("Page18", "ROJoin", "0")
            Exxmle("Page18", "ROJoinPC", "0")
            Exxmle("Page18", "CNCN", "0")
            Exxmle("Page18", "CirSn", "0")
            Exxmle("Page18", "ROJoinCir", "0")

            ' A nested path such as Page6/Color creates each missing level before the attribute is
            ' added.
            Exxmle("Page6/Color", "Color11", "255,0,0")
            Exxmle("Page6/Deepen", "Layer1", "加深刀1")
            Exxmle("Page6/Deepen", "Layer2", "加深刀2")
            Exxmle("Page6/Deepen", "Layer3", "加深刀3")
            Exxmle("Page15", "MarkV", "2")
            Exxmle("Page15", "Precision", "1")
            Exxmle("Page15", "PrecisionINL", "0")
            Exxmle("Page6/Color", "DPColor1", "255,0,0")
            Exxmle("Page6/Color", "DPColor2", "255,0,0")
            Exxmle("Page6/Color", "DPColor3", "255,0,0")
            Exxmle("Page18", "Link", "1")
            Exxmle("Page26", "Slot", "1")
            Exxmle("Page26", "Slotvalue", "1")
            Exxmle("Page26", "JTSlot", "0")
            Exxmle("Page26", "Aid_H", "1")
            Exxmle("Page26", "Aid_V", "0")
            Exxmle("Page26", "ErrMG", "0")
            Exxmle("Page26", "PCLP", "1")
            Exxmle("Page18", "CIRsegmentation", "2")
            Exxmle("Page18", "CIRbend", "0")
            Exxmle("Page18", "CIRbend_Section", "30")
            Exxmle("Page18", "Rendering", "1")
            Exxmle("Page18", "Start", "1")
            Exxmle("Page18", "LenAndSet", "1")
            Exxmle("Page18", "ArcLenght", "50")


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns full paths for ten fixed module names in the plugin folder without checking that
    ''' they exist. LoadHD loads them in this order.
    ''' </summary>
    Function GetALLdll() As String()
        Dim dllpath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Dim filePath() As String = {
        IO.Path.Combine(dllpath, "hdframe.dll"),
        IO.Path.Combine(dllpath, "dalbeno.dll"),
        IO.Path.Combine(dllpath, "obmelia.dll"),
        IO.Path.Combine(dllpath, "hdro.dll"),
        IO.Path.Combine(dllpath, "lorratia.dll"),
        IO.Path.Combine(dllpath, "valrirel.dll"),
        IO.Path.Combine(dllpath, "OtherF.dll"),
        IO.Path.Combine(dllpath, "velriria.dll"),
        IO.Path.Combine(dllpath, "bradebex.dll"),
        IO.Path.Combine(dllpath, "jaldalor.dll")
}
        Return filePath
    End Function
    Sub save(name As String, value As String)
        Try

            Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim filrfath = IO.Path.Combine(path, "setting.xml")
            ' 创建XmlDocument对象
            If Not IO.File.Exists(filrfath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            ' 创建XmlDocument对象并加载XML文件
            Dim doc As New Xml.XmlDocument()
            doc.Load(filrfath)

            ' 查找包含文件路径的元素
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)

            If node IsNot Nothing Then
                ' For an attribute node, Value is the attribute text. For an element node,
                ' assigning Value throws, and the empty Catch absorbs the exception.
                node.Value = value
                doc.Save(filrfath)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Updates one value inside a template. HDXL turns template\&lt;filename&gt;.HDP plus the
    ''' Buckle\Buckle2 folder into a working file path, and the value is set by XPath in that file.
    ''' UpdateHDP then receives the template path and the working file, and the working file is
    ''' deleted. Example: plugin folder D:\Plug with filename A gives the template path
    ''' D:\Plug\template\A.HDP.
    ''' </summary>
    Sub savepat(filename As String, name As String, value As String)
        Try

            Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim hdr = "\template"
            Dim bk = "\Buckle\Buckle2"
            Dim HDP As New HDkeyen

            ' IO.Path.Combine with a single argument returns it unchanged, so the second argument
            ' is just the plugin path followed by \Buckle\Buckle2.
            Dim homeHDP = HDP.HDXL(IO.Path.Combine(path & hdr, filename & ".HDP"),
              IO.Path.Combine(path & bk))
            Dim filrfath = homeHDP
            ' 创建XmlDocument对象
            If Not IO.File.Exists(filrfath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            ' 创建XmlDocument对象并加载XML文件
            Dim doc As New Xml.XmlDocument()
            doc.Load(filrfath)

            ' 查找包含文件路径的元素
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)

            If node IsNot Nothing Then
                node.Value = value
                doc.Save(filrfath)
            End If
            ' UpdateHDP runs even when the XPath matched nothing and the working file was not
            ' re-saved. An exception before this line skips both UpdateHDP and the delete, which
            ' leaves the working file on disk.
            HDP.UpdateHDP(IO.Path.Combine(path & hdr, filename & ".HDP"), homeHDP)
            IO.File.Delete(homeHDP)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads one value from a template through the same HDXL working file that savepat uses.
    ''' Returns String.Empty when the XPath matches nothing. On an exception it writes a console
    ''' line and reaches the end without a Return, so the caller receives Nothing.
    ''' </summary>
    Function GETpat(filename As String, name As String) As String
        Try

            Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            ' Combining template\ with the file name this way produces the same path as the path &
            ' \template form used by savepat.
            Dim hdr = "template\"
            Dim bk = "\Buckle\Buckle2"
            Dim HDP As New HDkeyen

            Dim homeHDP = HDP.HDXL(IO.Path.Combine(path, hdr & filename & ".HDP"),
              IO.Path.Combine(path & bk))
            Dim filrfath = homeHDP
            ' 创建XmlDocument对象
            If Not IO.File.Exists(filrfath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            ' 创建XmlDocument对象并加载XML文件
            Dim doc As New Xml.XmlDocument()
            doc.Load(filrfath)
            ' The working file is deleted right after loading and before the query, because only
            ' the in-memory document is needed from here on.
            IO.File.Delete(filrfath)

            ' 查找包含文件路径的元素
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)

            If node IsNot Nothing Then
                Return node.Value
            Else
                Return String.Empty
            End If

        Catch ex As Exception
            Console.WriteLine($"XML 处理错误: {ex.Message}")
        End Try
    End Function
    Function GETSETstring(name As String) As String
        Try

            Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim filrfath = IO.Path.Combine(path, "setting.xml")
            ' 创建XmlDocument对象
            If Not IO.File.Exists(filrfath) Then
                Throw New FileNotFoundException("设置文件未找到")
            End If

            ' 创建XmlDocument对象并加载XML文件
            Dim doc As New Xml.XmlDocument()
            doc.Load(filrfath)

            ' 查找包含文件路径的元素
            Dim node As Xml.XmlNode = doc.SelectSingleNode(name)

            If node IsNot Nothing Then
                Return node.Value
            Else
                Return String.Empty
            End If

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the attribute text, or String.Empty when the attribute is absent. node must be an
    ''' element, because Attributes is Nothing for other node kinds and indexing it would throw.
    ''' </summary>
    Private Function GetAttributeValue(node As Xml.XmlNode, attrName As String) As String
        If node.Attributes(attrName) IsNot Nothing Then
            Return node.Attributes(attrName).Value
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Parses using the current culture's number format. Any text that fails to parse, including an
    ''' empty string, gives 0, for example abc gives 0, so a stored 0 cannot be told apart from a
    ''' failed parse.
    ''' </summary>
    Private Function ParseDouble(value As String) As Double
        Dim result As Double
        If Double.TryParse(value, result) Then
            Return result
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Runs the key-side function named mytest with a and b and returns its 8-byte result as a
    ''' Double. Steps: take the D8Run semaphore, pack a into bytes 0 to 7 and b into bytes 8 to 15,
    ''' SetVar, RunFuntion, GetVar, then release. Any failing step releases and closes the semaphore
    ''' and returns 0.
    ''' </summary>
    Public Function mytest(a As Double, b As Double, KeyPath As String) As Double
        Dim ss As Double
        ' A named semaphore with initial and maximum count 1, so all code that waits on D8Run, in
        ' this process or another, takes turns using the key. The wait is limited to 10000 ms, and
        ' execution continues once it returns.
        Dim hSemaphore = CInt(D8.CreateSemaphore(0, 1, 1, "D8Run"))
        D8.WaitForSingleObject(hSemaphore, 10000)

        Dim buf(0 To 15) As Byte '变量的总长=8+8 =16
        '组织数据,将变量放入缓冲区
        Covert.var2Buf(buf, 0, a, 8)
        Covert.var2Buf(buf, 8, b, 8)
        LastErr1 = mD8.SetVar(buf, 8, 16, KeyPath)
        If LastErr1 <> 0 Then
            D8.ReleaseSemaphore(hSemaphore, 1, Nothing)
            D8.CloseHandle(hSemaphore)
            Return ss
        End If
        LastErr1 = mD8.RunFuntion("mytest", KeyPath)
        If LastErr1 <> 0 Then
            D8.ReleaseSemaphore(hSemaphore, 1, Nothing)
            D8.CloseHandle(hSemaphore)
            Return ss
        End If
        ' Reads 8 bytes back into the start of buf, over the place where a was packed. buf2Var
        ' converts them into ss only after the semaphore is released.
        LastErr1 = mD8.GetVar(buf, 0, 8, KeyPath)
        If LastErr1 <> 0 Then
            D8.ReleaseSemaphore(hSemaphore, 1, Nothing)
            D8.CloseHandle(hSemaphore)
            Return ss
        End If

        ' Every exit path pairs release with close, so the semaphore count returns to 1 for the
        ' next caller.
        D8.ReleaseSemaphore(hSemaphore, 1, Nothing)
        D8.CloseHandle(hSemaphore)
        Covert.buf2Var(ss, buf, 0)
        Return ss

    End Function

    ''' <summary>
    ''' Overwrites setting.xml in the plugin folder with the complete default tree, written as UTF-8
    ''' with tab indentation, and discards every saved value, unlike Exxmle. The element and
    ''' attribute names here are the XPath targets used by save, GETSETstring and Exxmle, so
    ''' renaming one here breaks those lookups.
    ''' </summary>
    <CommandMethod("REHDSET")>
    Sub seveset()
        ' 获取当前程序集的路径
        Dim path As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        ' 定义要保存的XML文件的完整路径
        Dim filePath As String = IO.Path.Combine(path, "setting.xml")

        ' 创建XmlWriterSettings对象来设置XML的写入选项
        Dim settings As New Xml.XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = vbTab
        settings.Encoding = System.Text.Encoding.UTF8

        ' 使用XmlWriter将数据写入XML文件
        Using writer As Xml.XmlWriter = Xml.XmlWriter.Create(filePath, settings)
            writer.WriteStartDocument() ' 开始XML文档

            ' 写入根元素
            writer.WriteStartElement("Setting")

            ' 写入Home节点及其属性
            writer.WriteStartElement("Home")
            writer.WriteAttributeString("Material", "201")
            writer.WriteAttributeString("Pal", "1")
            writer.WriteAttributeString("HDparameters", "0")
            'Module1
            writer.WriteStartElement("Module1")
            writer.WriteAttributeString("Thickness", "1.0")
            writer.WriteAttributeString("RMthickness", "0.5")
            writer.WriteEndElement()
            'Module2
            writer.WriteStartElement("Module2")
            writer.WriteAttributeString("RMthickness", "0.5")
            writer.WriteAttributeString("K", "0.33")
            writer.WriteAttributeString("NOpc", "0")
            writer.WriteAttributeString("RMdmc", "0")
            writer.WriteAttributeString("KandTH", "1")
            writer.WriteAttributeString("Multiple", "0.85")
            writer.WriteAttributeString("Half", "0")
            writer.WriteEndElement()
            'Module3
            writer.WriteStartElement("Module3")
            writer.WriteAttributeString("Fdepth", "300")
            writer.WriteAttributeString("Bthickness", "5")
            writer.WriteAttributeString("Hdepth", "300")
            writer.WriteAttributeString("Hea", "0")
            writer.WriteAttributeString("Tdepth", "300")
            writer.WriteAttributeString("Tea", "0")
            writer.WriteAttributeString("Nob", "0")
            writer.WriteEndElement()
            'Module4
            writer.WriteStartElement("Module4")
            writer.WriteAttributeString("ComboBox1", "1")
            writer.WriteAttributeString("Usetable", "0")
            writer.WriteAttributeString("Table", "0")
            writer.WriteEndElement()

            'Module5
            writer.WriteStartElement("Module5")
            writer.WriteEndElement()

            ' Closes Home after Module1 through Module5. Without this call, Page2 would become a
            ' child of Home.
            writer.WriteEndElement()
            ' 写入Page2节点及其属性
            writer.WriteStartElement("Page2")
            writer.WriteAttributeString("Udepth", "200")
            writer.WriteAttributeString("Ddepth", "200")
            writer.WriteAttributeString("Ldepth", "200")
            writer.WriteAttributeString("Rdepth", "200")
            writer.WriteAttributeString("UNdepth", "0")
            writer.WriteAttributeString("UNdepthvalue", "200")
            writer.WriteAttributeString("Splice", "1")
            writer.WriteAttributeString("Back", "2")
            writer.WriteAttributeString("Backsize", "1")
            writer.WriteAttributeString("Back3size", "5")
            writer.WriteAttributeString("Back3sizeCT", "0")
            writer.WriteAttributeString("Usebk", "0")
            writer.WriteAttributeString("Usebkty", "0")

            writer.WriteEndElement()

            ' 写入Page3节点及其属性
            writer.WriteStartElement("Page3")
            writer.WriteAttributeString("HL", "1")
            writer.WriteAttributeString("HLO", "1")

            writer.WriteStartElement("H")
            writer.WriteAttributeString("Align", "1")
            writer.WriteAttributeString("Bias", "0")
            writer.WriteAttributeString("Depth", "200")
            writer.WriteEndElement()

            writer.WriteStartElement("T")
            writer.WriteAttributeString("Align", "1")
            writer.WriteAttributeString("Bias", "0")
            writer.WriteAttributeString("Depth", "200")
            writer.WriteEndElement()

            writer.WriteEndElement()

            ' 写入Page4节点及其属性
            writer.WriteStartElement("Page4")
            writer.WriteAttributeString("Hwidth", "3")

            writer.WriteStartElement("Buckle1")
            writer.WriteAttributeString("V1", "0")
            writer.WriteAttributeString("V1TH", "1")
            writer.WriteAttributeString("Spacing", "50")
            writer.WriteAttributeString("Bspacing", "14")
            writer.WriteAttributeString("Width", "0")
            writer.WriteAttributeString("Lreserve", "2")
            writer.WriteAttributeString("Vreserve", "0.5")
            writer.WriteAttributeString("Direction", "1")
            writer.WriteEndElement()

            writer.WriteStartElement("Buckle2")
            writer.WriteAttributeString("V1", "0")
            writer.WriteAttributeString("V1TH", "1")
            writer.WriteAttributeString("Spacing", "50")
            writer.WriteAttributeString("Bspacing", "14")
            writer.WriteAttributeString("Width", "0")
            writer.WriteAttributeString("Lreserve", "2")
            writer.WriteAttributeString("Vreserve", "0.5")
            writer.WriteAttributeString("Direction", "1")
            writer.WriteEndElement()

            ' Closes Page4 after both Buckle children.
            writer.WriteEndElement()

            ' 写入Page5节点及其属性
            writer.WriteStartElement("Page5")
            writer.WriteAttributeString("RM", "")

            writer.WriteStartElement("NUM")
            writer.WriteAttributeString("ONnum", "0")
            writer.WriteAttributeString("ONnumT", "0")
            writer.WriteAttributeString("Color", "255,0,0")
            writer.WriteAttributeString("Prefix", "A-")
            writer.WriteAttributeString("Texthight", "2.5")
            writer.WriteAttributeString("Ptexthight", "2.5")
            writer.WriteAttributeString("Px", "0")
            writer.WriteAttributeString("Py", "0")
            writer.WriteAttributeString("Layer", " BH")
            writer.WriteEndElement()
            writer.WriteStartElement("Hole")
            writer.WriteAttributeString("D", "3")
            writer.WriteAttributeString("Spacing", "80")
            writer.WriteAttributeString("Bspacing", "8")
            writer.WriteEndElement()


            writer.WriteEndElement()

            ' 写入Page6节点及其属性
            writer.WriteStartElement("Page6")
            writer.WriteAttributeString("lineDZ", "0")
            writer.WriteAttributeString("Dottedline", "1")
            writer.WriteAttributeString("Dimdottedline", "1")
            writer.WriteAttributeString("Cssmt", "1")
            writer.WriteAttributeString("M304", "0")

            writer.WriteStartElement("Color")
            writer.WriteAttributeString("Color1", "255,255,255")
            writer.WriteAttributeString("Color2", "255,0,0")
            writer.WriteAttributeString("Color3", "255,165,0")
            writer.WriteAttributeString("Color4", "0,255,0")
            writer.WriteAttributeString("Color5", "0,255,0")
            writer.WriteAttributeString("Color6", "255,0,0")
            writer.WriteAttributeString("Color7", "50,205,50")
            writer.WriteAttributeString("Color8", "127,255,0")
            writer.WriteAttributeString("Color9", "127,255,0")
            writer.WriteAttributeString("Color10", "255,0,0")
            writer.WriteAttributeString("Color11", "255,0,0")
            writer.WriteAttributeString("DPColor1", "255,0,0")
            writer.WriteAttributeString("DPColor2", "255,0,0")
            writer.WriteAttributeString("DPColor3", "255,0,0")
            writer.WriteEndElement()

            writer.WriteStartElement("Layer")
            writer.WriteAttributeString("Layer1", "图层1")
            writer.WriteAttributeString("Layer2", "图层2")
            writer.WriteAttributeString("Layer3", "图层3")
            writer.WriteAttributeString("Layer4", "图层4")
            writer.WriteAttributeString("Bylayer1", "0")
            writer.WriteAttributeString("Bylayer2", "0")
            writer.WriteAttributeString("Bylayer3", "0")
            writer.WriteAttributeString("Bylayer4", "0")
            writer.WriteEndElement()

            writer.WriteStartElement("Deepen")
            writer.WriteAttributeString("Deepen1", "1")
            writer.WriteAttributeString("Deepen2", "2")
            writer.WriteAttributeString("Deepen3", "3")
            writer.WriteAttributeString("Value1", "-0.1")
            writer.WriteAttributeString("Value2", "-0.1")
            writer.WriteAttributeString("Value3", "-0.1")
            writer.WriteAttributeString("Layer1", "加深刀1")
            writer.WriteAttributeString("Layer2", "加深刀2")
            writer.WriteAttributeString("Layer3", "加深刀3")
            writer.WriteEndElement()

            writer.WriteStartElement("EXlength")
            writer.WriteAttributeString("STEN", "1")
            writer.WriteAttributeString("Cut", "1")
            writer.WriteAttributeString("Value1", "8")
            writer.WriteAttributeString("Value2", "10")
            writer.WriteAttributeString("Value3", "300")
            writer.WriteAttributeString("Maxw", "1")
            writer.WriteEndElement()

            writer.WriteStartElement("Label")
            writer.WriteAttributeString("ON", "0")
            writer.WriteAttributeString("Texthight", "80")
            writer.WriteAttributeString("Time", "1")
            writer.WriteAttributeString("Area", "1")
            writer.WriteAttributeString("Material", "1")
            writer.WriteAttributeString("Count", "1")
            writer.WriteAttributeString("Text1", "")
            writer.WriteAttributeString("Text2", "")
            writer.WriteAttributeString("Text3", "")
            writer.WriteAttributeString("Text4", "")
            writer.WriteAttributeString("Text5", "")
            writer.WriteEndElement()

            writer.WriteStartElement("Quote")
            writer.WriteAttributeString("DIMlaser", "")
            writer.WriteAttributeString("DIMPC", "")
            writer.WriteEndElement()


            ' Closes Page6 after its Color, Layer, Deepen, EXlength, Label and Quote children.
            writer.WriteEndElement()

            ' Page13部分
            writer.WriteStartElement("Page13")
            writer.WriteAttributeString("Ldmc", "0")
            writer.WriteAttributeString("angle1", "90")
            writer.WriteAttributeString("angle2", "90")
            writer.WriteAttributeString("Length", "1000")
            writer.WriteAttributeString("Chamfer", "1")

            writer.WriteAttributeString("Haha", "0")

            writer.WriteEndElement()

            ' Page15部分
            writer.WriteStartElement("Page15")
            writer.WriteAttributeString("Value1", "10")
            writer.WriteAttributeString("Value2", "5")
            writer.WriteAttributeString("Value3", "20")
            writer.WriteAttributeString("Value4", "0")
            writer.WriteAttributeString("Odd-even", "2")
            writer.WriteAttributeString("Useframe", "0")
            writer.WriteAttributeString("UseST", "1")
            writer.WriteAttributeString("Bcount", "10")
            writer.WriteAttributeString("Pcount", "5")
            writer.WriteAttributeString("Dim", "1")
            writer.WriteAttributeString("MarkV", "2")
            writer.WriteAttributeString("Precision", "1")
            writer.WriteAttributeString("PrecisionINL", "0")
            writer.WriteEndElement()

            ' Page16部分
            writer.WriteStartElement("Page16")
            writer.WriteAttributeString("Value1", "12")
            writer.WriteAttributeString("Value2", "10")
            writer.WriteAttributeString("Value3", "3")
            writer.WriteAttributeString("Value4", "100")
            writer.WriteAttributeString("Value5", "3")
            writer.WriteAttributeString("Value6", "0.1")
            writer.WriteAttributeString("Value7", "0.1")
            writer.WriteAttributeString("Value8", "0.1")
            writer.WriteEndElement()

            ' Page17部分
            writer.WriteStartElement("Page17")
            writer.WriteAttributeString("Prefix", "")
            writer.WriteAttributeString("Suffix", "")
            writer.WriteAttributeString("Texthight", "20")
            writer.WriteAttributeString("ComboBox1", "1")
            writer.WriteAttributeString("Color", "0,255,64")
            writer.WriteEndElement()

            ' Page18部分
            writer.WriteStartElement("Page18")
            writer.WriteAttributeString("Along", "1")
            writer.WriteAttributeString("Alcor", "1")
            writer.WriteAttributeString("Tal", "2")
            writer.WriteAttributeString("EX", "0")
            writer.WriteAttributeString("EXvalue", "50")
            writer.WriteAttributeString("NUM", "1")
            writer.WriteAttributeString("Prefix", "A")
            writer.WriteAttributeString("Texthight", "5")
            writer.WriteAttributeString("Smtt", "20")
            writer.WriteAttributeString("Cnt", "5")
            writer.WriteAttributeString("Hbex", "0")
            writer.WriteAttributeString("HbexValue", "5")
            writer.WriteAttributeString("HbG", "0")
            writer.WriteAttributeString("HbGValue", "2")

            writer.WriteAttributeString("CNCN", "0")
            writer.WriteAttributeString("ROJoin", "0")
            writer.WriteAttributeString("ROJoinPC", "0")
            writer.WriteAttributeString("CirSn", "0")
            writer.WriteAttributeString("ROJoinCir", "0")
            writer.WriteAttributeString("Link", "1")

            writer.WriteAttributeString("CIRsegmentation", "2")
            writer.WriteAttributeString("CIRbend", "0")
            writer.WriteAttributeString("CIRbend_Section", "30")
            writer.WriteAttributeString("Rendering", "1")
            writer.WriteAttributeString("Start", "1")

            writer.WriteAttributeString("LenAndSet", "1")
            writer.WriteAttributeString("ArcLenght", "50")
            writer.WriteEndElement()

            ' Page19部分
            writer.WriteStartElement("Page19")
            writer.WriteAttributeString("R", "0")
            writer.WriteAttributeString("Length", "100")
            writer.WriteAttributeString("Width", "100")
            writer.WriteAttributeString("Value1", "10")
            writer.WriteAttributeString("Value2", "10")
            writer.WriteAttributeString("Value3", "5")
            writer.WriteAttributeString("Value4", "5")
            writer.WriteAttributeString("Thickness", "1")
            writer.WriteAttributeString("CC", "0.5")
            writer.WriteAttributeString("Type", "1")
            writer.WriteAttributeString("EX", "0")
            writer.WriteAttributeString("Path", "")
            writer.WriteAttributeString("Nopc", "0")
            writer.WriteEndElement()

            ' Page21部分
            writer.WriteStartElement("Page21")
            writer.WriteAttributeString("Name", "门套")
            writer.WriteAttributeString("Pcount", "2")
            writer.WriteAttributeString("ComboBox1", "0")
            writer.WriteAttributeString("ComboBox2", "0")
            writer.WriteEndElement()

            ' Page24部分
            writer.WriteStartElement("Page24")
            writer.WriteAttributeString("Path", "")
            ' Written empty. LoadHD's Exxmle calls leave these empty because the attributes
            ' already exist.
            writer.WriteAttributeString("Count", "")
            writer.WriteAttributeString("Spacing", "")
            writer.WriteEndElement()

            ' Page26部分
            writer.WriteStartElement("Page26")
            writer.WriteAttributeString("Slot", "1")
            writer.WriteAttributeString("Slotvalue", "1")
            writer.WriteAttributeString("JTSlot", "0")
            writer.WriteAttributeString("Aid_H", "1")
            writer.WriteAttributeString("Aid_V", "0")
            writer.WriteAttributeString("ErrMG", "0")
            writer.WriteAttributeString("PCLP", "1")
            writer.WriteEndElement()

            ' Closes the Setting root.
            writer.WriteEndElement()
            writer.WriteEndDocument() ' 结束XML文档

        End Using
    End Sub
    ''' <summary>
    ''' Adds one attribute under a slash-separated element path below the root, creating missing
    ''' elements on the way, and never overwrites. If the attribute already exists, the file is not
    ''' even saved. If setting.xml is missing, a new document with an XML declaration and a Setting
    ''' root is started. Example: Page6/Deepen walks Setting, then Page6, then Deepen.
    ''' </summary>
    Sub Exxmle(parentPath As String, attributeName As String, value As String)
        Dim doc As New Xml.XmlDocument()
        Dim filePath As String = IO.Path.Combine(IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), "setting.xml") ' 使用正确的XML文件路径

        Try
            ' 确保目录存在
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(filePath))

            ' 加载或创建XML文档
            If IO.File.Exists(filePath) Then
                doc.Load(filePath)
            Else
                ' 创建XML声明（可选）
                Dim xmlDeclaration As Xml.XmlDeclaration = doc.CreateXmlDeclaration("1.0", "utf-8", Nothing)
                doc.AppendChild(xmlDeclaration)

                ' 创建根元素（可选）
                Dim root As Xml.XmlElement = doc.CreateElement("Setting")
                doc.AppendChild(root)
            End If

            ' 查找或创建父节点
            Dim current As Xml.XmlNode = doc.DocumentElement
            ' SelectSingleNode with a bare name matches the first direct child with that name.
            ' Empty segments are skipped, so an empty parentPath adds the attribute to the root
            ' itself.
            For Each element As String In parentPath.Split("/"c)
                If Not String.IsNullOrWhiteSpace(element) Then
                    Dim child As Xml.XmlNode = current.SelectSingleNode(element)
                    If child Is Nothing Then
                        child = doc.CreateElement(element)
                        current.AppendChild(child)
                    End If
                    current = child
                End If
            Next

            ' 将节点转换为XmlElement类型，并检查是否有属性
            Dim parentElement As Xml.XmlElement = TryCast(current, Xml.XmlElement)
            If parentElement IsNot Nothing Then
                If Not parentElement.HasAttribute(attributeName) Then
                    parentElement.SetAttribute(attributeName, value)
                    ' Saves after every added attribute, so a run of calls writes the file once
                    ' for each new attribute.
                    doc.Save(filePath)
                Else
                    ' 属性已存在，不执行任何操作
                End If
            Else
                Throw New InvalidOperationException("父节点不是元素节点，无法添加属性")
            End If
        Catch ex As Exception
            ' 处理或记录异常
            Console.WriteLine($"XML操作错误: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the attribute names, not their values, of every Patname element anywhere in the
    ''' template, in document order and including duplicates. For example, a Patname with attributes
    ''' W and H gives W, H. HDXL is called outside the Try, so its exceptions reach the caller. Load
    ''' or query errors only write a console line and return whatever was collected.
    ''' </summary>
    Function GetPatname(filename As String) As List(Of String)

        Dim Patname As New List(Of String)
        Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim hdr = "\template"
        Dim bk = "\Buckle\Buckle2"
        Dim HDP As New HDkeyen
        Dim homeHDP = HDP.HDXL(IO.Path.Combine(path & hdr, filename & ".HDP"),
                   IO.Path.Combine(path & bk))
        Try
            ' 创建XmlDocument对象并加载XML文件
            Dim doc As New Xml.XmlDocument()
            doc.Load(homeHDP)
            IO.File.Delete(homeHDP)

            ' 查询所有Patname节点
            Dim nodes As Xml.XmlNodeList = doc.SelectNodes("//Patname")

            ' 遍历找到的节点
            For Each node As Xml.XmlNode In nodes

                ' 处理节点的属性
                If node.Attributes IsNot Nothing Then
                    For Each attribute As Xml.XmlAttribute In node.Attributes
                        Patname.Add(attribute.Name)


                    Next
                End If
            Next

        Catch ex As Exception
            Console.WriteLine("XML 处理错误: " & ex.Message)
        End Try
        Return Patname
    End Function

    ''' <summary>
    ''' Lists template names: the .HDP file names in the template folder, without extension and
    ''' without subfolders. These are the filename arguments the template methods above expect. A
    ''' missing folder gives an empty list.
    ''' </summary>
    Public Function GetFile() As List(Of String)

        Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim filename As New List(Of String)
        ' 目标文件夹路径
        Dim folderPath As String = IO.Path.Combine(path & "\template")

        ' 检查文件夹是否存在
        If Not Directory.Exists(folderPath) Then

            Return New List(Of String)()
        End If

        ' 获取文件夹中所有 .HDP 文件，并提取文件名（不包括扩展名）
        Dim HDPFiles = Directory.GetFiles(folderPath, "*.HDP", SearchOption.TopDirectoryOnly) _
        .Select(Function(filePath) IO.Path.GetFileNameWithoutExtension(filePath))
        filename.AddRange(HDPFiles)
        ' 返回文件列表
        Return filename

    End Function

    ''' <summary>
    ''' Turns the Stty children of a template into display lines. Linear and Labelpr each produce
    ''' one line with their Formula, or 无公式 when it is empty, and other element names add nothing.
    ''' The Formula lookup runs for every child, so any child without that attribute throws; the
    ''' exception is caught and the function returns Nothing.
    ''' </summary>
    Function getStty(name As String) As List(Of String)
        Try
            ' 读取并解析XML
            Dim elements As List(Of XmlElementInfo) = ReadSttyElements(name)
            Dim tishi As New List(Of String)
            ' 输出结果
            For Each element As XmlElementInfo In elements
                Dim elementName = element.ElementName
                Dim Formula As String = element.Attributes("Formula")
                If elementName = "Linear" Then
                    If Formula <> "" Then
                        tishi.Add("线性拉伸量 =  " & Formula)
                    End If
                    If Formula = "" Then
                        tishi.Add("线性拉伸量 =  无公式")
                    End If
                End If
                If elementName = "Labelpr" Then
                    If Formula <> "" Then
                        tishi.Add("文字标签=  " & Formula)
                    End If
                    If Formula = "" Then
                        tishi.Add("文字标签=  无公式")
                    End If


                End If

            Next
            Return tishi
        Catch ex As Exception
            Console.WriteLine("读取XML失败: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Flattens every direct child element of every Stty element into XmlElementInfo records
    ''' holding the element name and all of its attributes. There is no Try here, so HDXL, load and
    ''' cast failures reach the caller. Every child of Stty must be an element, because a comment or
    ''' text child fails the XmlElement cast.
    ''' </summary>
    Public Function ReadSttyElements(name As String) As List(Of XmlElementInfo)
        Dim elements As New List(Of XmlElementInfo)

        Dim path = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim hdr = "template\"
        Dim bk = "\Buckle\Buckle2"
        Dim HDP As New HDkeyen
        Dim homeHDP = HDP.HDXL(IO.Path.Combine(path, hdr & name & ".HDP"),
                   IO.Path.Combine(path & bk))

        ' 加载XML文档
        Dim doc As New Xml.XmlDocument()
        doc.Load(homeHDP)
        ' Deleted right after loading; the query below works on the in-memory document.
        IO.File.Delete(homeHDP)

        ' 查找所有Stty节点
        Dim sttyNodes As Xml.XmlNodeList = doc.SelectNodes("//Stty")

        ' 遍历所有找到的Stty节点
        For Each sttyNode As Xml.XmlElement In sttyNodes
            ' 获取Stty节点下的所有子节点
            For Each childNode As Xml.XmlElement In sttyNode.ChildNodes
                ' 创建一个新的元素信息对象
                Dim elementInfo As New XmlElementInfo()
                elementInfo.ElementName = childNode.Name
                elementInfo.Attributes = New Dictionary(Of String, String)

                ' 获取子节点的所有属性
                For Each attr As Xml.XmlAttribute In childNode.Attributes
                    elementInfo.Attributes.Add(attr.Name, attr.Value)
                Next

                ' 将元素信息添加到列表中
                elements.Add(elementInfo)
            Next
        Next

        ' 返回读取到的所有元素信息
        Return elements
    End Function

    <CommandMethod("HDparameters")>
    Sub HDparameters()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim Dpo As New PromptDoubleOptions("请输入新值: ")
        Dpo.AllowNegative = False
        Dpo.AllowZero = True
        Dim res = ed.GetDouble(Dpo)
        If res.Status <> PromptStatus.OK Then Return
        ' CInt rounds half to even: 2.5 gives 2, 3.5 gives 4, and 2.7 gives 3.
        Dim value = CInt(res.Value.ToString)
        ' save only edits an existing attribute. Both LoadHD's Exxmle call and REHDSET create this
        ' one; if neither has run, nothing changes. The Integer is converted to a string for the
        ' value parameter.
        save("/Setting/Home/@HDparameters", value)
    End Sub

End Class
