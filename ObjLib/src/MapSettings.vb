''' <summary>
''' A settings dialog for choosing a map provider and editing that provider's key, secret, tile
''' width and tile height, plus an opacity percentage, all kept in the per-user settings store under
''' application "OBJECT", section "MapSettings". Choosing a provider in ComboBox1 reads its stored
''' values into the controls. Button1 writes them back under provider-specific names, refreshes
''' Class1.mapcoloralpha and closes, while Button2 closes without writing. Callers may set
''' MapProvider before showing the form to preselect a provider.
''' </summary>
Public Class MapSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key and secret text last read for the chosen provider, copied into TextBox1 and TextBox2
    ''' after each read.
    ''' </summary>
    Dim key1 As String = ""
    Dim key2 As String = ""
    ''' <summary>
    ''' Tile width and height for the chosen provider, set on each selection change; a stored value
    ''' that is missing or not a whole number ends up as 256.
    ''' </summary>
    Public tilex, tiley As Integer
    ''' <summary>
    ''' Provider to preselect when the form loads; empty or Nothing selects the first ComboBox1
    ''' entry.
    ''' </summary>
    Public MapProvider As String

    Private Sub MapSettings_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If MapProvider = "" Then
            ComboBox1.SelectedItem = ComboBox1.Items.Item(0)
        Else
            ' Setting SelectedItem raises SelectedIndexChanged when the index changes, so the tile
            ' lists are filled by that handler rather than here.
            ComboBox1.SelectedItem = MapProvider
        End If
        ' Reads the key and secret again for the resolved provider; provider text outside these
        ' four cases leaves key1 and key2 unchanged.
        Select Case ComboBox1.Text
            Case "Google Maps"
                key1 = GetSetting("OBJECT", "MapSettings", "GoogleKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "GoogleSecret", "")
            Case "OpenStreetMap"
                key1 = GetSetting("OBJECT", "MapSettings", "OpenStreetKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "OpenStreetSecret", "https://maps.example/")
            Case "OpenCycleMap"
                key1 = GetSetting("OBJECT", "MapSettings", "OpenCycleKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "OpenCycleSecret", "http://www.opencyclemap.org")
            Case "Bing Maps"
                key1 = GetSetting("OBJECT", "MapSettings", "BingKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "BingSecret", "")
        End Select
        TextBox1.Text = key1
        TextBox2.Text = key2
        ' The stored percentage comes back as text and Int truncates it, so "75.6" shows as 75;
        ' with nothing stored the default gives 100.
        NumericUpDown1.Value = Int(GetSetting("OBJECT", "MapSettings", "Alpha", 100))
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        key1 = TextBox1.Text
        ' Each provider saves its four values under its own name prefix, so saving one provider
        ' never overwrites another's entries; provider text outside the four cases saves only the
        ' opacity.
        Select Case ComboBox1.Text
            Case "Google Maps"
                SaveSetting("OBJECT", "MapSettings", "GoogleKey", TextBox1.Text)
                SaveSetting("OBJECT", "MapSettings", "GoogleTilex", ComboTilex.Text)
                SaveSetting("OBJECT", "MapSettings", "GoogleTiley", ComboTiley.Text)
                SaveSetting("OBJECT", "MapSettings", "GoogleSecret", TextBox2.Text)
            Case "OpenStreetMap"
                SaveSetting("OBJECT", "MapSettings", "OpenStreetKey", TextBox1.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenStreetTilex", ComboTilex.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenStreetTiley", ComboTiley.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenStreetSecret", TextBox2.Text)
            Case "OpenCycleMap"
                SaveSetting("OBJECT", "MapSettings", "OpenCycleKey", TextBox1.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenCycleTilex", ComboTilex.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenCycleTiley", ComboTiley.Text)
                SaveSetting("OBJECT", "MapSettings", "OpenCycleSecret", TextBox2.Text)
            Case "Bing Maps"
                SaveSetting("OBJECT", "MapSettings", "BingKey", TextBox1.Text)
                SaveSetting("OBJECT", "MapSettings", "BingTilex", ComboTilex.Text)
                SaveSetting("OBJECT", "MapSettings", "BingTiley", ComboTiley.Text)
                SaveSetting("OBJECT", "MapSettings", "BingSecret", TextBox2.Text)
        End Select
        SaveSetting("OBJECT", "MapSettings", "Alpha", NumericUpDown1.Value)
        ' Reads back the percentage just saved and scales it to a fraction, e.g. 75 becomes 0.75.
        Class1.mapcoloralpha = Val(GetSetting("OBJECT", "MapSettings", "Alpha", 1)) / 100
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Clearing first stops entries from the previously chosen provider piling up in the tile
        ' lists.
        ComboTilex.Items.Clear()
        ComboTiley.Items.Clear()
        Select Case ComboBox1.Text
            Case "Google Maps"
                key1 = GetSetting("OBJECT", "MapSettings", "GoogleKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "GoogleSecret", "")
                ' Stored text that is not a whole number reads as 0.
                tilex = TileSize(GetSetting("OBJECT", "MapSettings", "GoogleTilex", "0"))
                tiley = TileSize(GetSetting("OBJECT", "MapSettings", "GoogleTiley", "0"))
                ComboTilex.Items.Add("")
                ComboTiley.Items.Add("")
            Case "OpenStreetMap"
                key1 = GetSetting("OBJECT", "MapSettings", "OpenStreetKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "OpenStreetSecret", "https://maps.example/")
                tilex = TileSize(GetSetting("OBJECT", "MapSettings", "OpenStreetTilex", "0"))
                tiley = TileSize(GetSetting("OBJECT", "MapSettings", "OpenStreetTiley", "0"))
                ComboTilex.Items.Add("")
                ComboTilex.Items.Add("")
                ComboTilex.Items.Add("")
                ComboTiley.Items.Add("")
                ComboTiley.Items.Add("")
                ComboTiley.Items.Add("")
            Case "OpenCycleMap"
                key1 = GetSetting("OBJECT", "MapSettings", "OpenCycleKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "OpenCycleSecret", "http://www.opencyclemap.org")
                tilex = TileSize(GetSetting("OBJECT", "MapSettings", "OpenCycleTilex", "0"))
                tiley = TileSize(GetSetting("OBJECT", "MapSettings", "OpenCycleTiley", "0"))
                ComboTilex.Items.Add("")
                ComboTilex.Items.Add("")
                ComboTilex.Items.Add("")
                ComboTiley.Items.Add("")
                ComboTiley.Items.Add("")
            Case "Bing Maps"
                key1 = GetSetting("OBJECT", "MapSettings", "BingKey", "")
                key2 = GetSetting("OBJECT", "MapSettings", "BingSecret", "")
                tilex = TileSize(GetSetting("OBJECT", "MapSettings", "BingTilex", "0"))
                tiley = TileSize(GetSetting("OBJECT", "MapSettings", "BingTiley", "0"))
                ComboTilex.Items.Add("")
                ComboTilex.Items.Add("")
                ComboTiley.Items.Add("")
                ComboTiley.Items.Add("")
        End Select
        TextBox1.Text = key1
        TextBox2.Text = key2
        ' Zero here means the value was missing or unparseable, e.g. stored "abc" reads as 0 and
        ' is shown as 256.
        If tilex = 0 Then tilex = 256
        If tiley = 0 Then tiley = 256
        ComboTilex.Text = tilex
        ComboTiley.Text = tiley
    End Sub

    ''' <summary>
    ''' Closes without writing anything, so edits made in the form are discarded.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Parses with Integer.TryParse in the current culture; text that is empty or too large for an
    ''' Integer, such as "99999999999", yields 0, which the caller turns into 256.
    ''' </summary>
    Private Function TileSize(ByVal text As String) As Integer
        Dim n As Integer
        If Not Integer.TryParse(text, n) Then n = 0
        Return n
    End Function
End Class
