Imports System.IO

''' <summary>The setting.xml that GETvalue reads beside valrirel.dll: a test writes its own and puts the one found back.</summary>
Public Module Settings
    Private ReadOnly File As String = Path.Combine(Path.GetDirectoryName(GetType(valrirel.GETvalue).Assembly.Location), "setting.xml")

    ''' <summary>What Sheet_Metal.parameter() reads, with the values 012's REHDSET writes, and the page of the job.</summary>
    Private Function Xml(page As XElement) As XElement
        Return <Setting>
                   <Home Material="201"><Module2 RMthickness="0.5" K="0.33" NOpc="0" KandTH="1" Multiple="0.85" Half="0"/></Home>
                   <Page6 Dottedline="1" Dimdottedline="1" M304="0">
                       <Color Color1="255,255,255" Color2="255,0,0" Color3="255,165,0" Color4="0,255,0" Color5="0,255,0" Color6="255,0,0" Color7="50,205,50" Color8="127,255,0" Color9="127,255,0" Color10="255,0,0" Color11="255,0,0" DPColor1="255,0,0" DPColor2="255,0,0" DPColor3="255,0,0"/>
                       <Layer Layer1="图层1" Layer2="图层2" Layer3="图层3" Layer4="图层4" Bylayer1="0" Bylayer2="0" Bylayer3="0" Bylayer4="0"/>
                       <Deepen Deepen1="1" Deepen2="2" Deepen3="3" Value1="-0.1" Value2="-0.1" Value3="-0.1" Layer1="加深刀1" Layer2="加深刀2" Layer3="加深刀3"/>
                   </Page6>
                   <Page15 Precision="1" PrecisionINL="0"/>
                   <Page17 Color="0,255,64"/>
                   <%= page %>
               </Setting>
    End Function

    ''' <summary>Runs body with these settings and the page given as setting.xml.</summary>
    Public Sub WithSettings(page As XElement, body As Action)
        KeepFile(File, Sub()
                           Xml(page).Save(File)
                           body()
                       End Sub)
    End Sub
End Module
