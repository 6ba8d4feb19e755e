''' <summary>out\, where the parts read setting.xml and their folders beside their DLLs: a test writes its own setting.xml and puts the one found back.</summary>
Public Module Settings
    Public ReadOnly Dir As String = IO.Path.GetDirectoryName(GetType(Settings).Assembly.Location)
    Public ReadOnly SettingFile As String = IO.Path.Combine(Dir, "setting.xml")

    ''' <summary>The keys Sheet_Metal.parameter(), GETdeep and jmk read, with the values 012's REHDSET writes, and the pages given.</summary>
    Public Function Defaults(ParamArray pages As XElement()) As XElement
        Return <Setting>
                   <Home Material="201">
                       <Module2 RMthickness="0.5" K="0.33" NOpc="0" RMdmc="0" KandTH="1" Multiple="0.85" Half="0"/>
                   </Home>
                   <Page6 lineDZ="0" Dottedline="1" Dimdottedline="1" Cssmt="1" M304="0">
                       <Color Color1="255,255,255" Color2="255,0,0" Color3="255,165,0" Color4="0,255,0" Color5="0,255,0" Color6="255,0,0" Color7="50,205,50" Color8="127,255,0" Color9="127,255,0" Color10="255,0,0" Color11="255,0,0" DPColor1="255,0,0" DPColor2="255,0,0" DPColor3="255,0,0"/>
                       <Layer Layer1="图层1" Layer2="图层2" Layer3="图层3" Layer4="图层4" Bylayer1="0" Bylayer2="0" Bylayer3="0" Bylayer4="0"/>
                       <Deepen Deepen1="1" Deepen2="2" Deepen3="3" Value1="-0.1" Value2="-0.1" Value3="-0.1" Layer1="加深刀1" Layer2="加深刀2" Layer3="加深刀3"/>
                       <EXlength STEN="1" Cut="1" Value1="8" Value2="10" Value3="300" Maxw="1"/>
                       <Label Area="1"/>
                       <Quote DIMlaser="" DIMPC=""/>
                   </Page6>
                   <Page13 Ldmc="0" angle1="90" angle2="90" Length="1000" Chamfer="1" Haha="0"/>
                   <Page15 Value1="10" Value2="5" Value3="20" Value4="0" Useframe="0" UseST="1" Pcount="5" Dim="1" Precision="1" PrecisionINL="0"/>
                   <Page17 Color="0,255,64"/>
                   <%= pages %>
               </Setting>
    End Function

    ''' <summary>Runs body with xml as setting.xml.</summary>
    Public Sub WithSettings(xml As XElement, body As Action)
        KeepFile(SettingFile, Sub()
                                  xml.Save(SettingFile)
                                  body()
                              End Sub)
    End Sub
End Module
