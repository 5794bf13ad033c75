''' <summary>
''' Line weight in hundredths of a millimetre, as DXF group 370 stores it; -1 ByLayer, -2 ByBlock,
''' -3 the default weight. Callers spell each weight three ways (Lw025, LineW025, W25).
''' </summary>
Public Enum LineWeight
    ByLayer = -1 : kLnWtByLayer = -1 : LineWBYlayer = -1 : LwUnDefined = -1 : W_Reset = -1
    ByBlock = -2 : kLnWtByBlock = -2 : LineWBYBLOCK = -2
    [Default] = -3 : Default1 = -3 : default_ = -3 : ByLineWeightDefault = -3 : ByLWDefault = -3 : LineWDefault = -3
    Lw000 = 0 : LineW0 = 0 : W0 = 0
    Lw005 = 5 : LineW005 = 5 : W5 = 5
    Lw009 = 9 : LineW009 = 9 : W9 = 9 : W09 = 9
    Lw013 = 13 : LineW013 = 13 : W13 = 13
    Lw015 = 15 : LineW015 = 15 : W15 = 15
    Lw018 = 18 : LineW018 = 18 : W18 = 18
    Lw020 = 20 : LineW020 = 20 : W20 = 20
    Lw025 = 25 : LineW025 = 25 : W25 = 25
    Lw030 = 30 : LineW030 = 30 : W30 = 30
    Lw035 = 35 : LineW035 = 35 : W35 = 35
    Lw040 = 40 : LineW040 = 40 : W40 = 40
    Lw050 = 50 : LineW050 = 50 : W50 = 50
    Lw053 = 53 : LineW053 = 53 : W53 = 53
    Lw060 = 60 : LineW060 = 60 : W60 = 60
    Lw070 = 70 : LineW070 = 70 : W70 = 70
    Lw080 = 80 : LineW080 = 80 : W80 = 80
    Lw090 = 90 : LineW090 = 90 : W90 = 90
    Lw100 = 100 : LineW100 = 100 : W100 = 100
    Lw106 = 106 : LineW106 = 106 : W106 = 106
    Lw120 = 120 : LineW120 = 120 : W120 = 120
    Lw140 = 140 : LineW140 = 140 : W140 = 140
    Lw158 = 158 : LineW158 = 158 : W158 = 158
    Lw200 = 200 : LineW200 = 200 : W200 = 200
    Lw211 = 211 : LineW211 = 211 : W211 = 211
End Enum
