' Reads named settings and drawing definitions from .HDP XML template files in the assembly's
' template folder, and turns the formulas stored there into numbers or text. The GET* methods read
' one attribute through an XPath built by GETSETstring, and getpat gathers name/value pairs from
' /Base/<section>. ReadSttyElements flattens the children of every Stty node, which getStty_lineea
' and getStty_Labelpr filter into Linear and Labelpr objects. Linear lengths come from CaF_lineea
' substituting variables and EEN_lineea_ceshi evaluating the result. Labelpr text comes from
' CaF_Labelpr, which substitutes variables everywhere except inside #…# pairs. The class keeps no
' fields, so every method that reads XML loads the file again.
Imports AcadBase
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports System.Data


Public Class GETpat
    Public Function GETBoolean(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As Boolean
        Dim a3 As String
        ' In VB a Nothing path2 compares equal to "", so it takes the shorter XPath path1/@name.
        If path2 <> "" Then
            a3 = GETSETstring(fileName, path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            a3 = GETSETstring(fileName, path1 & "/@" & name)
        End If
        If a3 = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds the same XPath as GETBoolean and returns the attribute text unchanged, or an empty
    ''' string when the node is absent.
    ''' </summary>
    Public Function GETstring(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As String
        If path2 <> "" Then
            Return GETSETstring(fileName, path1 & "/" & path2 & "/@" & name)
        ElseIf path2 = "" Then
            Return GETSETstring(fileName, path1 & "/@" & name)
        End If
    End Function

    ''' <summary>
    ''' Empty or non-numeric attribute text becomes 0, and the parsed Double is handed back through
    ''' the String return type.
    ''' </summary>
    Public Function GETdouble(ByVal path1 As String, ByVal path2 As String, ByVal name As String, ByVal fileName As String) As String
        Dim a3 As String
        If path2 <> "" Then
            a3 = GETSETstring(fileName, path1 & "/" & path2 & "/@" & name)
        End If
        If path2 = "" Then
            a3 = GETSETstring(fileName, path1 & "/@" & name)
        End If
        Dim value As Double
        If Double.TryParse(a3, value) Then
            Return value
        Else
            Return 0
        End If
    End Function
    Public Function GETSETstring(fileName As String, name As String) As String
        Try
            ' 获取当前程序所在的目录
            Dim currentDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim jq As New HDkeyen()

            ' 构建相对路径
            Dim settingsPath As String = jq.HDXL(System.IO.Path.Combine(currentDirectory + "\template", fileName + ".HDP"), System.IO.Path.Combine(currentDirectory + "\Buckle\Buckle2"))

            ' 检查文件是否存在
            If Not System.IO.File.Exists(settingsPath) Then
                Throw New System.IO.FileNotFoundException("设置文件未找到")
            End If

            Dim xmlDoc As New System.Xml.XmlDocument()
            xmlDoc.Load(settingsPath)
            Dim labelStrNode As System.Xml.XmlNode = xmlDoc.SelectSingleNode(name)
            If labelStrNode IsNot Nothing Then
                Return labelStrNode.Value
            Else
                Return String.Empty
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    ''' <summary>
    ''' The names returned match the name/fileName arguments that the other methods append ".HDP"
    ''' to. Only the top level of the template folder is searched, and a missing folder gives an
    ''' empty list rather than an exception.
    ''' </summary>
    Public Function GetFile() As List(Of String)
        Dim currentDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Dim fileNamesWithoutExtension As New List(Of String)()
        Dim directoryPath As String = Path.Combine(currentDirectory + "\template")
        ' 检查目录是否存在
        If Not Directory.Exists(directoryPath) Then
            Return New List(Of String)() ' 返回空列表
        End If
        Dim filePaths = Directory.GetFiles(directoryPath, "*.HDP", SearchOption.TopDirectoryOnly)
        fileNamesWithoutExtension.AddRange(filePaths.Select(Function(filePath) Path.GetFileNameWithoutExtension(filePath)))
        Return fileNamesWithoutExtension
    End Function

    ''' <summary>
    ''' Reads every Linear element and turns it into a Linear built from its MAX and MIN corner
    ''' points and a vector. That vector's length is the evaluated Formula and its direction is ANG.
    ''' TT is only ever set to True, never reset, so the caller must start it at False.
    ''' </summary>
    Public Function getStty_lineea(name As String, patlist As List(Of Patname), ByRef TT As Boolean) As List(Of Linear)
        Try
            Dim elements As List(Of XmlElementInfo) = ReadSttyElements(name)
            Dim slist As New List(Of Linear)
            For Each element In elements
                If element.ElementName = "Linear" Then
                    ' Double.Parse throws when an attribute is missing or not a number, so each
                    ' Linear element must carry all five numeric attributes.
                    Dim MAX_X As Double = Double.Parse(element.Attributes("MAX_X"))
                    Dim MAX_Y As Double = Double.Parse(element.Attributes("MAX_Y"))
                    Dim Min_X As Double = Double.Parse(element.Attributes("MIN_X"))
                    Dim Min_y As Double = Double.Parse(element.Attributes("MIN_Y"))
                    Dim ANG As Double = Double.Parse(element.Attributes("ANG"))
                    Dim Formula As String = (element.Attributes("Formula"))

                    Dim result As String = CaF_lineea(Formula, patlist, name)
                    Dim rd, t, T1, T2 As Double
                    ' Stops at the first formula that does not evaluate to a number: TT flags it
                    ' and the Linear objects built so far are still returned.
                    If Not Double.TryParse(result.ToString(), rd) Then
                        TT = True
                        Exit For
                    End If
                    ' Math.Cos and Math.Sin take ANG in radians. For example, a result of 10 with
                    ' ANG 0 gives the vector (10, 0, 0).
                    T = result * Math.Cos(ANG)
                    T1 = result * Math.Sin(ANG)
                    Dim vector As New Vector3d(T, T1, 0)
                    Dim s As New Linear(New Point3d(MAX_X, MAX_Y, 0), New Point3d(Min_X, Min_y, 0), vector)
                    slist.Add(s)
                End If
            Next

            Return slist
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Console.WriteLine("读取XML失败: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Labelpr text is only substituted, never evaluated. A Formula "L = #L#" with L = 100 becomes
    ''' the text "100 = #L#".
    ''' </summary>
    Public Function getStty_Labelpr(name As String, patlist As List(Of Patname)) As List(Of Labelpr)
        Try
            Dim elements As List(Of XmlElementInfo) = ReadSttyElements(name)
            Dim slist As New List(Of Labelpr)
            For Each element In elements
                If element.ElementName = "Labelpr" Then
                    Dim PositionX As Double = Double.Parse(element.Attributes("PositionX"))
                    Dim PositionY As Double = Double.Parse(element.Attributes("PositionY"))
                    Dim Width As Double = Double.Parse(element.Attributes("Width"))
                    Dim TextHight As Double = Double.Parse(element.Attributes("TextHight"))
                    Dim Formula As String = (element.Attributes("Formula"))
                    Dim result As String = CaF_Labelpr(Formula, patlist)
                    Dim po As New Point3d(PositionX, PositionY, 0)
                    Dim s As New Labelpr(po, Width, TextHight, result)
                    slist.Add(s)
                End If
            Next

            Return slist
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Console.WriteLine("读取XML失败: " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Case-insensitive keys mean that when patlist holds the same name twice, in any casing, the
    ''' later value wins.
    ''' </summary>
    Public Function CaF_lineea(Formula As String, patlist As List(Of Patname), name As String) As String
        Dim patDictionary As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        For Each pat In patlist

            patDictionary(pat.name) = pat.value
        Next


        Dim newExpression As String = Formula
        getpat(name, "Basis")

        ' Variables are matched as whole words, so a key "L" leaves "LEN" untouched. For example,
        ' "L*2+W" with L = 100 and W = 50 becomes "100*2+50" and evaluates to "250".
        For i As Integer = 0 To patDictionary.Keys.Count - 1

            If System.Text.RegularExpressions.Regex.IsMatch(newExpression, $"\b{System.Text.RegularExpressions.Regex.Escape(patDictionary.Keys(i))}\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then

                Dim value As Double
                ' A variable that appears in the formula but holds non-numeric text aborts with
                ' "", which getStty_lineea then reports through TT. Variables absent from the
                ' formula are never checked.
                If Not Double.TryParse(patDictionary(patDictionary.Keys(i)).ToString(), value) Then

                    Return ""
                End If

                ' 使用正则表达式匹配并保留变量名称的大小写
                newExpression = System.Text.RegularExpressions.Regex.Replace(newExpression, $"\b{System.Text.RegularExpressions.Regex.Escape(patDictionary.Keys(i))}\b", patDictionary(patDictionary.Keys(i)), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            End If
        Next


        Dim result As String = EEN_lineea_ceshi(newExpression)

        Return result
    End Function

    ''' <summary>
    ''' Accepts only plain arithmetic; anything with letters, ^ or commas returns "" instead of
    ''' being rewritten.
    ''' </summary>
    Private Function EEN_lineea(expression As String) As String
        Try
            ' Full-width parentheses are turned into ASCII ones first, so the character checks and
            ' DataTable.Compute accept them.
            expression = expression.Replace("（", "(").Replace("）", ")")
            expression = expression.Trim()

            ' 检查表达式是否为纯数字表达式
            If IsPureNumericExpression(expression) Then
                Dim dataTable As New DataTable()

                ' 将结果转换为Double类型
                Return Convert.ToDouble(dataTable.Compute(expression, "")).ToString()
            Else
                Console.WriteLine("表达式包含非数字字符，停止执行")
                Return ""
            End If
        Catch ex As System.Exception
            Console.WriteLine($"计算错误: {ex.Message}")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Plain arithmetic goes straight to DataTable.Compute. Anything else, such as function calls,
    ''' ^ or !c, is rewritten by CalculateMathExpression first. Any failure returns "".
    ''' </summary>
    Public Function EEN_lineea_ceshi(expression As String) As String
        Try
            expression = expression.Replace("（", "(").Replace("）", ")")
            expression = expression.Trim()

            ' 检查表达式是否为纯数字表达式
            If IsP(expression) Then
                Dim dataTable As New DataTable()

                ' 将结果转换为Double类型
                Return Convert.ToDouble(dataTable.Compute(expression, "")).ToString()
            Else
                Return CalculateMathExpression(expression)
            End If
        Catch ex As System.Exception
            Console.WriteLine($"计算错误: {ex.Message}")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Allows only digits, + - * / ( ) . and whitespace, so a single letter, caret or comma routes
    ''' the expression to CalculateMathExpression.
    ''' </summary>
    Private Function IsP(expression As String) As Boolean
        Dim pattern As String = "^[0-9+\-*/().\s]+$"
        Return Regex.IsMatch(expression, pattern)
    End Function
    ''' <summary>
    ''' Lower-casing first lets "SIN(" and "Sqrt(" match the lower-case patterns. The order matters:
    ''' !c, then trig, then sqrt, then ^. This lets "sqrt(16)^2" become "4^2" and then "16" before
    ''' Compute sees it.
    ''' </summary>
    Private Function CalculateMathExpression(expression As String) As String
        Try
            ' 替换函数名并处理角度转换
            Dim processedExpression As String = expression.ToLower()
            processedExpression = ProcessCustomFunctions(processedExpression)  ' 处理自定义函数
            processedExpression = ProcessTrigonometricFunctions(processedExpression)
            processedExpression = ProcessSquareRoot(processedExpression)
            processedExpression = ProcessPower(processedExpression)

            ' 使用DataTable计算表达式
            Dim dataTable As New DataTable()
            Dim result As Object = dataTable.Compute(processedExpression, "")

            Return Convert.ToDouble(result).ToString()
        Catch ex As System.Exception
            Console.WriteLine($"数学表达式计算错误: {ex.Message}")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Each pass replaces the first "!c(a,b)" with sqrt(a²+b²) and rescans. The loop ends once no
    ''' "!c(" is left, or when the first one found has no matching ")" or no top-level comma.
    ''' </summary>
    Private Function ProcessCustomFunctions(expression As String) As String
        Dim processedExpression As String = expression

        ' 处理!c函数
        Dim changed As Boolean = True
        While changed
            changed = False
            Dim cfuncIndex As Integer = processedExpression.IndexOf("!c(", StringComparison.OrdinalIgnoreCase)

            If cfuncIndex >= 0 Then
                ' cfuncIndex + 2 is the index of "(", so the search begins just after it with a
                ' depth of 1.
                Dim closeParen As Integer = FindMatchingParenthesis(processedExpression, cfuncIndex + 2)

                If closeParen > cfuncIndex Then
                    Dim cfuncCall As String = processedExpression.Substring(cfuncIndex, closeParen - cfuncIndex + 1)
                    ' Strips the leading "!c(" and the trailing ")". For example, in "!c(3,4)+1"
                    ' the call is "!c(3,4)", the args are "3,4", and the result gives "5+1".
                    Dim args As String = cfuncCall.Substring(3, cfuncCall.Length - 4)

                    ' 分割参数
                    Dim commaPos As Integer = FindCommaOutsideParentheses(args)
                    If commaPos >= 0 Then
                        Dim arg1 As String = args.Substring(0, commaPos).Trim()
                        Dim arg2 As String = args.Substring(commaPos + 1).Trim()

                        ' 计算参数值
                        Dim value1 As Double = EvaluateExpression(arg1)
                        ' An argument that cannot be evaluated counts as 0 (see
                        ' EvaluateExpression), so "!c(x,4)" yields 4.
                        Dim value2 As Double = EvaluateExpression(arg2)

                        Dim result As Double = Math.Sqrt(value1 * value1 + value2 * value2)
                        processedExpression = processedExpression.Remove(cfuncIndex, cfuncCall.Length).Insert(cfuncIndex, result.ToString())
                        changed = True
                    End If
                End If
            End If
        End While

        Return processedExpression
    End Function

    ''' <summary>
    ''' startIndex must point at an opening "(". Returns the index of its matching ")", or -1 when
    ''' the parentheses never balance.
    ''' </summary>
    Private Function FindMatchingParenthesis(expression As String, startIndex As Integer) As Integer
        Dim parenCount As Integer = 1
        For i As Integer = startIndex + 1 To expression.Length - 1
            If expression(i) = "("c Then
                parenCount += 1
            ElseIf expression(i) = ")"c Then
                parenCount -= 1
                If parenCount = 0 Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Tracks nesting depth and returns the first comma at depth 0, or -1 when there is none.
    ''' </summary>
    Private Function FindCommaOutsideParentheses(expression As String) As Integer
        Dim parenCount As Integer = 0
        For i As Integer = 0 To expression.Length - 1
            If expression(i) = "("c Then parenCount += 1
            If expression(i) = ")"c Then parenCount -= 1
            If expression(i) = ","c AndAlso parenCount = 0 Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Plain numbers are parsed directly; other text goes through DataTable.Compute, and any error
    ''' gives 0 rather than propagating.
    ''' </summary>
    Private Function EvaluateExpression(expression As String) As Double
        Try
            ' 如果是纯数字，直接转换
            Dim trimmed As String = expression.Trim()
            If IsNumeric(trimmed) Then
                Return Double.Parse(trimmed)
            End If

            ' 其他情况使用DataTable
            Dim dt As New DataTable()
            Return Convert.ToDouble(dt.Compute(trimmed, ""))
        Catch ex As System.Exception
            Console.WriteLine($"计算表达式失败: {expression} - {ex.Message}")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Only whether the parse succeeds matters; the parsed value is discarded. Inside this class
    ''' this method hides VB's own IsNumeric.
    ''' </summary>
    Private Function IsNumeric(value As String) As Boolean
        Return Double.TryParse(value, 0)
    End Function
    ''' <summary>
    ''' Arguments are read as degrees. "[^)]+" stops at the first ")", so only a literal number
    ''' inside works. A nested or symbolic argument fails Double.Parse and the whole call is
    ''' replaced by "0".
    ''' </summary>
    Private Function ProcessTrigonometricFunctions(expression As String) As String
        ' 处理三角函数（将角度转换为弧度）
        Dim processedExpression As String = expression

        ' 处理sin函数
        Dim sinMatches As MatchCollection = Regex.Matches(processedExpression, "sin\(([^)]+)\)")
        For Each m As Match In sinMatches
            Try
                Dim angle As Double = Double.Parse(m.Groups(1).Value)
                ' For example, sin(30) gives 30·π/180 ≈ 0.5236 radians, and its sine, about 0.5,
                ' replaces the text.
                Dim radian As Double = Math.Sin(angle * Math.PI / 180)

                ' String.Replace swaps every identical occurrence at once, so a later duplicate
                ' match finds nothing left to replace.
                processedExpression = processedExpression.Replace(m.Value, radian.ToString())
            Catch ex As System.Exception
                Console.WriteLine($"解析sin参数失败: {ex.Message}")
                processedExpression = processedExpression.Replace(m.Value, "0")
            End Try
        Next

        ' 处理cos函数
        Dim cosMatches As MatchCollection = Regex.Matches(processedExpression, "cos\(([^)]+)\)")
        For Each m As Match In cosMatches
            Try
                Dim angle As Double = Double.Parse(m.Groups(1).Value)
                Dim radian As Double = Math.Cos(angle * Math.PI / 180)

                processedExpression = processedExpression.Replace(m.Value, radian.ToString())
            Catch ex As System.Exception
                Console.WriteLine($"解析cos参数失败: {ex.Message}")
                processedExpression = processedExpression.Replace(m.Value, "0")
            End Try
        Next

        ' 处理tan函数
        Dim tanMatches As MatchCollection = Regex.Matches(processedExpression, "tan\(([^)]+)\)")
        For Each m As Match In tanMatches
            Try
                Dim angle As Double = Double.Parse(m.Groups(1).Value)
                Dim radian As Double = Math.Tan(angle * Math.PI / 180)

                processedExpression = processedExpression.Replace(m.Value, radian.ToString())
            Catch ex As System.Exception
                Console.WriteLine($"解析tan参数失败: {ex.Message}")
                processedExpression = processedExpression.Replace(m.Value, "0")
            End Try
        Next

        Return processedExpression
    End Function

    ''' <summary>
    ''' Like the trig step, only a literal number argument is supported; anything else becomes "0".
    ''' </summary>
    Private Function ProcessSquareRoot(expression As String) As String
        ' 处理平方根函数
        Dim processedExpression As String = expression

        Dim sqrtMatches As MatchCollection = Regex.Matches(processedExpression, "sqrt\(([^)]+)\)")
        For Each m As Match In sqrtMatches
            Try
                Dim value As Double = Double.Parse(m.Groups(1).Value)
                Dim sqrtValue As Double = Math.Sqrt(value)

                processedExpression = processedExpression.Replace(m.Value, sqrtValue.ToString())
            Catch ex As System.Exception
                Console.WriteLine($"解析sqrt参数失败: {ex.Message}")
                processedExpression = processedExpression.Replace(m.Value, "0")
            End Try
        Next

        Return processedExpression
    End Function

    ''' <summary>
    ''' Only number^number with literal operands is folded. Because trig and sqrt ran first, their
    ''' results can serve as operands.
    ''' </summary>
    Private Function ProcessPower(expression As String) As String
        ' 处理幂运算（使用Math.Pow函数）
        Dim processedExpression As String = expression

        Dim powerMatches As MatchCollection = Regex.Matches(processedExpression, "(\d+(?:\.\d+)?)\^(\d+(?:\.\d+)?)")
        ' Matches are replaced from last to first so that earlier match indexes stay valid after
        ' each replacement changes the string length. For example, "2^3+1.5^2" becomes "2^3+2.25"
        ' and then "8+2.25".
        For idx As Integer = powerMatches.Count - 1 To 0 Step -1
            Dim m As Match = powerMatches(idx)
            Try
                Dim baseValue As Double = Double.Parse(m.Groups(1).Value)
                Dim exponent As Double = Double.Parse(m.Groups(2).Value)
                Dim powerResult As Double = Math.Pow(baseValue, exponent)

                processedExpression = processedExpression.Remove(m.Index, m.Length).Insert(m.Index, powerResult.ToString())
            Catch ex As System.Exception
                Console.WriteLine($"解析幂运算失败: {ex.Message}")
                processedExpression = processedExpression.Remove(m.Index, m.Length).Insert(m.Index, "0")
            End Try
        Next

        Return processedExpression
    End Function

    ''' <summary>
    ''' Spaces are removed before matching, and the pattern allows the same character set as IsP.
    ''' </summary>
    Function IsPureNumericExpression(expression As String) As Boolean
        ' 移除所有空格
        Dim cleanedExpression As String = expression.Replace(" ", "")

        ' 正则表达式模式：只允许数字、小数点、加减乘除符号、括号和空白
        Dim pattern As String = "^[\d\.\+\-\*\/\(\)\s]+$"

        ' 使用正则表达式检查表达式是否只包含数字和允许的字符
        Return Regex.IsMatch(cleanedExpression, pattern)
    End Function
    ''' <summary>
    ''' Text between a pair of "#" marks is left untouched. The "#" characters themselves stay in
    ''' the output.
    ''' </summary>
    Public Function CaF_Labelpr(Formula As String, patlist As List(Of Patname)) As String
        Dim patDictionary As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        For Each pat In patlist

            patDictionary(pat.name) = pat.value
        Next

        Dim newExpression As String = Formula

        For Each key In patDictionary.Keys
        ' Protected ranges are rebuilt for each key because the previous key's replacements shift
        ' character positions. Marks pair up as first–second, third–fourth and so on, and an
        ' unpaired last "#" protects nothing.
        Dim protectedRanges As New List(Of (Integer, Integer))()
        Dim i As Integer = 0

        While i < newExpression.Length

            Dim start As Integer = newExpression.IndexOf("#", i)
            If start = -1 Then
                Exit While
            End If

            Dim [end] As Integer = newExpression.IndexOf("#", start + 1)
            If [end] = -1 Then
                Exit While
            End If

            protectedRanges.Add((start, [end]))
            i = [end] + 1
        End While

            Dim pattern As String = $"\b{Regex.Escape(key)}\b"
            Dim matches = Regex.Matches(newExpression, pattern, RegexOptions.IgnoreCase)

            ' Working from the last match back keeps the earlier match indexes valid while
            ' replacements change the string length.
            For idx As Integer = matches.Count - 1 To 0 Step -1
                Dim m As Match = matches(idx)

                Dim isInProtectedRange As Boolean = False
                For Each range In protectedRanges
                    ' A match counts as protected only when it lies strictly between the two "#"
                    ' characters of a range.
                    If m.Index > range.Item1 AndAlso m.Index + m.Length - 1 < range.Item2 Then
                        isInProtectedRange = True
                        Exit For
                    End If
                Next


                If Not isInProtectedRange Then

                    ' The value is inserted as text without any numeric check, since labels may
                    ' hold arbitrary strings.
                    newExpression = newExpression.Remove(m.Index, m.Length).Insert(m.Index, patDictionary(key))

                End If
            Next
        Next

        Return newExpression
    End Function
    ''' <summary>
    ''' Every attribute of every /Base/&lt;sname&gt; element becomes a Patname in document order,
    ''' with a fresh EXc(0, ""). Duplicate names across elements are all kept. Unlike
    ''' ReadSttyElements, a missing file surfaces as XmlDocument.Load's own exception.
    ''' </summary>
    Public Function getpat(name As String, sname As String) As List(Of Patname)
        Dim hash As New List(Of Patname)
        Dim xmlDoc As New XmlDocument

        Dim currentDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim jq As New HDkeyen()
        Dim settingsPath As String = jq.HDXL(System.IO.Path.Combine(currentDirectory + "\template", name + ".HDP"), System.IO.Path.Combine(currentDirectory + "\Buckle\Buckle2"))
        xmlDoc.Load(settingsPath)

        Dim StallNodes As XmlNodeList = xmlDoc.SelectNodes("/Base/" & sname)
        If StallNodes IsNot Nothing Then
            For Each StallNode As XmlNode In StallNodes

                For Each attribute As XmlAttribute In StallNode.Attributes

                    hash.Add(New Patname(attribute.Name, attribute.Value, New EXc(0, "")))
                Next
            Next
        End If
        Return hash
    End Function
    ''' <summary>
    ''' Returns the direct children of all Stty elements, wherever they sit in the document, in
    ''' document order, each with its name and a copy of its attributes. Callers filter this list by
    ''' ElementName.
    ''' </summary>
    Public Function ReadSttyElements(name As String) As List(Of XmlElementInfo)
        Dim results As New List(Of XmlElementInfo)()

        ' 获取当前程序所在的目录
        Dim currentDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim jq As New HDkeyen()

        ' 构建相对路径
        Dim settingsPath As String = jq.HDXL(System.IO.Path.Combine(currentDirectory + "\template", name + ".HDP"), System.IO.Path.Combine(currentDirectory + "\Buckle\Buckle2"))

        ' 检查文件是否存在
        If Not System.IO.File.Exists(settingsPath) Then
            Throw New System.IO.FileNotFoundException("XML文件不存在: " & settingsPath)
        End If

        ' 加载XML文件
        Dim xmlDoc As New System.Xml.XmlDocument()
        xmlDoc.Load(settingsPath)

        ' 选择所有Stty节点
        Dim sttyNodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes("//Stty")

        For Each node As System.Xml.XmlElement In sttyNodes
            ' 获取Stty节点下的所有子节点
            Dim children As System.Xml.XmlNodeList = node.ChildNodes
            ' Each child is cast to XmlElement, so Stty nodes are expected to contain only
            ' elements, not text or comments.
            For Each child As System.Xml.XmlElement In children
                Dim elementInfo As New XmlElementInfo()
                elementInfo.ElementName = child.Name

                ' 获取所有属性
                elementInfo.Attributes = New Dictionary(Of String, String)()
                For Each attr As System.Xml.XmlAttribute In child.Attributes
                    elementInfo.Attributes.Add(attr.Name, attr.Value)
                Next

                results.Add(elementInfo)
            Next
        Next

        Return results
    End Function
End Class

''' <summary>
''' Carries one Stty child element's tag name and attribute map. Attributes stays Nothing until
''' ReadSttyElements fills it.
''' </summary>
Public Class XmlElementInfo
    Public Property ElementName As String
    Public Property Attributes As Dictionary(Of String, String)
End Class
