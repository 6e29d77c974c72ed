' Prepares the multi-page window when it first loads. It scales fonts by a factor derived from
' Aufloesung, fixes and centres the window, lays out the bottom button row, the header and the
' address labels, and then sets up six page panels, each on the rectangle of the first. Pages 1, 2
' and 6 fill a single-column ListView from resource text split into lines, and page 3 lists
' folders with clickable icons plus the license input fields. Page 4 builds the download list with
' its total and progress bar, and page 5 the two progress bars and the error list. Layout runs in
' dependency order: the cancel button anchors the bottom row, a1_Pan's geometry is copied by every
' later panel, and some controls are placed from ListView item bounds, so those items must exist
' first.
Imports System.Drawing
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports ICSharpCode.SharpZipLib.Zip
Imports syrora.BIMeasy.Wizard.BIMeasy.Extensions

Partial Public Class Form_Wizard
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Load handler that does all one-time layout and content filling, then sets TabNr to 1 and
   ''' calls Tabschaltung as its last step.
   ''' </summary>
   Private Sub Form_Wizard_Load(sender As System.Object, e As EventArgs) Handles MyBase.Load
      ' Any runtime error in this Sub skips to the next statement, so one failing control,
      ' resource or helper call leaves the rest of the layout running and silently keeps the
      ' affected value as it was.
      On Error Resume Next
      ' Width reserved for a vertical scrollbar plus 2 pixels; subtracted from column widths below
      ' so single-column lists fit beside their scrollbar.
      Dim Scrollbalken As Integer = SystemInformation.VerticalScrollBarWidth + 2
      Dim assembly = Reflection.Assembly.GetExecutingAssembly.GetName
      Me.Adr21.Text = assembly.Version.ToString
      ' Packs the version into one number: Major + Minor/10 + Build/100, so version 2.3.4 gives 2
      ' + 0.3 + 0.04 = 2.34.
      Me.Adr21.Tag = assembly.Version.Major + (assembly.Version.Minor / 10) + (assembly.Version.Build / 100)
      ' An unset separator falls back to a period.
      If DezimalTrennZeichen = "" Then DezimalTrennZeichen = "." 'Default

      'Skalierung berechnen:
      Schriftgroesse = 1
      ' Scale factor is 96 divided by what Aufloesung returns, so a return of 120 gives 0.8 and a
      ' return of 96 gives 1. If Aufloesung raises an error, the skipped assignment leaves the 1
      ' set just before it in effect.
      Schriftgroesse = 96 / Aufloesung()

      ' Equal minimum, maximum and current size fix the window at 720 x 560, so the user cannot
      ' resize it and every position computed below stays valid.
      Me.MaximumSize = New System.Drawing.Size(720, 560)
      Me.MinimumSize = New System.Drawing.Size(720, 560)
      Me.Size = New System.Drawing.Size(720, 560)
      ' Centres the window in the primary screen's working area, e.g. width 1920 gives (1920 -
      ' 720) / 2 = 600; the division result is converted to Integer on assignment.
      Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Size.Width) / 2
      Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Size.Height) / 2

      einlesen = True
      Me.BackColor = System.Drawing.Color.White
      ' Moves the button far above the client area, out of view while it stays on the form.
      But_Fokus.Top = -1000


      'Buttons------------------------------------------------------------------------------
      If Schriftgroesse <> 1 Then
         ' Fonts are only replaced when the factor differs from 1. CInt rounds the scaled size:
         ' with factor 0.8, 9 becomes 7.2 → 7, 8 becomes 6.4 → 6 and 11 becomes 8.8 → 9.
         Me.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         But_Fokus.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse))
         FormHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(11 * Schriftgroesse))
      End If

      If Schriftgroesse <> 1 Then
         ' The bottom-row buttons get the same 9-point base size, scaled.
         But_cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         But_fore.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         But_back.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         But_help.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         But_Proxy.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         Info.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse), FontStyle.Bold)
      End If

      'ButtonPositions:
      'unten
      But_cancel.Top = Me.ClientRectangle.Height - But_cancel.Height - Rahmen
      ' The cancel button anchors the bottom row, one Rahmen from the right and bottom client
      ' edges. Every other button in the row is placed from it, so it must be positioned first.
      But_cancel.Left = Me.ClientRectangle.Width - But_cancel.Width - Rahmen
      ' The row is chained leftward: each button's Left is its right-hand neighbour's Left minus
      ' Rahmen and a button width, and all share cancel's Top.
      But_fore.Top = But_cancel.Top : But_fore.Left = But_cancel.Left - Rahmen - But_fore.Width
      But_back.Top = But_cancel.Top : But_back.Left = But_fore.Left - Rahmen - But_fore.Width
      But_help.Top = But_cancel.Top : But_help.Left = But_back.Left - Rahmen - But_help.Width
      But_Proxy.Top = But_cancel.Top : But_Proxy.Left = But_help.Left - Rahmen - But_Proxy.Width
      ' Info starts at the proxy button's left edge and stretches to one Rahmen from the right
      ' edge, at the row's height, so it lies over the whole button strip.
      Info.Left = But_Proxy.Left : Info.Top = But_cancel.Top : Info.Width = Me.ClientRectangle.Width - Info.Left - Rahmen : Info.Height = But_cancel.Height

      'Adressen:
      If Schriftgroesse <> 1 Then
         Adr1.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse), FontStyle.Bold)
         Adr2.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse))
         Adr3.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse))
         Adr4.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse))
         Adr11.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse), FontStyle.Underline)
         Adr12.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse), FontStyle.Underline)
         Adr21.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse))
         Adr31.Font = New System.Drawing.Font("Microsoft Sans Serif", CInt(8 * Schriftgroesse), FontStyle.Underline)
      End If

      'Header-------------------------------------------------------------------------------
      FormClose.Top = 1 : FormClose.Left = Me.Width - 1 - FormClose.Width
      ' The close button sits 1 pixel from the outer right edge. The header runs from x = 2 to 2
      ' pixels left of it and shares the header's text with the window title.
      FormHeader.Top = 6 : FormHeader.Left = 2 : FormHeader.Width = FormClose.Left - 2 - FormHeader.Left
      FormHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
      FormHeader.Text = "GalmeFen | BIM-EASY " & ProgrammVersion.ToString
      Me.Text = FormHeader.Text
      Me.BackgroundImageLayout = ImageLayout.None
      ' The background image is drawn unscaled at the top left.
      Me.BackgroundImage = My.Resources.Res_Icons.HG

      'Adressen links vom Formular:
      If Schriftgroesse = 1 Then
         ' The label block starts just below 11 Rahmen plus 2. The extra offset is 3 at factor 1;
         ' otherwise it is CInt(6 / factor), e.g. 0.8 gives 7.5, which CInt rounds to 8.
         Adr1.Left = Rahmen : Adr1.Top = (Rahmen * 11) + 2 + CInt(3 * Schriftgroesse)
      Else
         Adr1.Left = Rahmen : Adr1.Top = (Rahmen * 11) + 2 + CInt(6 / Schriftgroesse)
      End If
      ' Adr2 through Adr12 stack directly under each other, each Top being the previous label's
      ' Top plus its Height, so changing one label's height shifts all the ones below it.
      Adr2.Left = Rahmen : Adr2.Top = Adr1.Top + Adr1.Height
      Adr3.Left = Rahmen : Adr3.Top = Adr2.Top + Adr2.Height
      Adr4.Left = Rahmen : Adr4.Top = Adr3.Top + Adr3.Height
      Adr11.Left = Rahmen : Adr11.Top = Adr4.Top + Adr4.Height
      Adr12.Left = Rahmen : Adr12.Top = Adr11.Top + Adr11.Height
      ' The version label sits three Rahmen above the bottom button row.
      Adr21.Left = Rahmen : Adr21.Top = But_cancel.Top - (Rahmen * 3)
      ' Adr31 shares the bottom row's Top and Height and is sized to end two Rahmen left of the
      ' proxy button's left edge.
      Adr31.Left = Rahmen : Adr31.Top = But_cancel.Top : Adr31.Height = But_cancel.Height
      Adr31.Width = But_Proxy.Left - Rahmen - Rahmen

      '------------------------------------------------------------------------------------
      '------------------------------------------------------------------------------------
      a1_LV.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
      End If
      'Position:
      a1_Pan.Top = 11 * Rahmen + 2
      ' The panel starts at the same 11 Rahmen + 2 line as the label block, right of Adr2's width
      ' plus five Rahmen. Pages 2 to 6 copy this rectangle, so it must be set before them.
      a1_Pan.Left = Adr2.Width + (Rahmen * 5)
      ' The height leaves room for the bottom button row and three Rahmen of spacing under the
      ' panel.
      a1_Pan.Height = Me.ClientRectangle.Height - But_cancel.Height - 2 * Rahmen - Rahmen - a1_Pan.Top 'Fenster ist 11 Reihen niedriger (kein Logo mehr)
      a1_Pan.Width = Me.ClientRectangle.Width - Rahmen - a1_Pan.Left
      a1_Pan.BackColor = Color.Transparent
      'Listview-Size:
      a1_LV.Height = a1_Pan.Height - a1_LV.Top
      ' One column as wide as the list minus the scrollbar allowance, so the text column does not
      ' run under the vertical scrollbar.
      a1_LV.Columns.Add("Item", a1_LV.Width - Scrollbalken, HorizontalAlignment.Left)
      'Listview_Text:
      'http://stackoverflow.com/questions/3061353/add-text-to-listview-group-using-vb-net
      With a1_LV
         ' The welcome resource text goes through ReplaceStrings first, and TextToArray then
         ' splits it by the list's font and column width.
         Dim myText As String = ReplaceStrings(My.Resources.Res_Wizard.Wizard_txt, True, False)
         Dim TextArray = TextToArray(myText, .Font, .Columns(0).Width)
         ' Element 0 of the split text becomes the group header; only elements 1 to UBound become
         ' rows.
         Dim LVG As New ListViewGroup(TextArray(0).Trim, HorizontalAlignment.Left) : LVG.Name = "Welcome"
         ' Embedded controls, groups and items are cleared before the single group is added, so
         ' the list ends up holding only this content. The group is added to the ListView before
         ' any item is assigned to it.
         .RemoveAllEmbeddedControls()
         .Groups.Clear()
         .Items.Clear()
         .Groups.Add(LVG)
         Dim LV1 As ListViewItem
         ' If the split yields only a header line, the loop body never runs and the group stays
         ' empty.
         For j = 1 To UBound(TextArray)
            LV1 = New ListViewItem()
            With LV1
               .Group = LVG
               ' Rows are named Info1, Info2 and so on, matching their index in the split text.
               .Name = "Info" & j
               .Text = TextArray(j).Trim
               .Tag = ""
               .UseItemStyleForSubItems = False
            End With
            .Items.Add(LV1)
         Next
      End With

      'Seite 2------------------------------------------------------------------------------
      'Load Listviewcontent
      a2_LV.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
         a2_LicFalse.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         a2_LicTrue.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
      End If
      'Position:
      a2_Pan.Top = a1_Pan.Top
      ' Every page panel takes a1_Pan's position, size and background, so all pages occupy the
      ' same area and are told apart only by which panel is shown.
      a2_Pan.Left = a1_Pan.Left
      a2_Pan.Height = a1_Pan.Height
      a2_Pan.Width = a1_Pan.Width
      a2_Pan.BackColor = a1_Pan.BackColor
      ' Both license controls are stacked from the panel bottom: a2_LicTrue one Rahmen above it
      ' and a2_LicFalse directly above a2_LicTrue.
      a2_LicTrue.Top = a2_Pan.Height - a2_LicTrue.Height - Rahmen
      a2_LicFalse.Top = a2_LicTrue.Top - a2_LicFalse.Height
      ' The list fills down to two Rahmen above a2_LicFalse, and a2_Linie is drawn at the list's
      ' lower edge.
      a2_LV.Height = a2_LicFalse.Top - Rahmen - Rahmen - a2_LV.Top
      a2_Linie.Top = a2_LV.Top + a2_LV.Height
      'Listview-Size:
      a2_LV.Columns.Add("Item", a2_LV.Width - Scrollbalken, HorizontalAlignment.Left)
      'Listview_Text:
      'http://stackoverflow.com/questions/3061353/add-text-to-listview-group-using-vb-net
      With a2_LV
         ' Same header-plus-rows filling as page 1, using the license resource text and a group
         ' named License.
         Dim myText2 As String = ReplaceStrings(My.Resources.Res_Wizard.License_txt, True, False)
         Dim TextArray2 = TextToArray(myText2, .Font, .Columns(0).Width)
         Dim LVG2 As New ListViewGroup(TextArray2(0).Trim, HorizontalAlignment.Left) : LVG2.Name = "License"
         .RemoveAllEmbeddedControls()
         .Groups.Clear()
         .Items.Clear()
         .Groups.Add(LVG2)
         Dim LV2 As ListViewItem
         For j = 1 To UBound(TextArray2)
            LV2 = New ListViewItem()
            With LV2
               .Group = LVG2
               .Name = "Info" & j
               .Text = TextArray2(j).Trim
               .Tag = ""
               .UseItemStyleForSubItems = False
            End With
            .Items.Add(LV2)
         Next
      End With

      'Seite 3------------------------------------------------------------------------------
      'Load Listviewcontent
      a3_LV.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
         a3_SN.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         a3_FC.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
      End If
      'Position:
      a3_Pan.Top = a1_Pan.Top
      ' Page 3 copies a1_Pan's rectangle like the other pages.
      a3_Pan.Left = a1_Pan.Left
      a3_Pan.Height = a1_Pan.Height
      a3_Pan.Width = a1_Pan.Width
      a3_Pan.BackColor = a1_Pan.BackColor
      ' The list fills the panel below its own Top.
      a3_LV.Height = a3_Pan.Height - a3_LV.Top
      a3_LV.Columns.Add("Beschreibung", 200, HorizontalAlignment.Left)
      a3_LV.Columns.Add("Icon", 16, HorizontalAlignment.Left)
      ' The path column takes what remains after the 200- and 16-pixel columns, one pixel per
      ' column and the scrollbar allowance, e.g. width 500 and allowance 19 give 500 - 200 - 16 -
      ' 3 - 19 = 262.
      a3_LV.Columns.Add("Pfad", a3_LV.Width - a3_LV.Columns(0).Width - a3_LV.Columns(1).Width - a3_LV.Columns.Count - Scrollbalken, HorizontalAlignment.Left)
      ' Three groups: the CAD program folders (header shows Allpl_Version), the LG folders and the
      ' license rows.
      Dim L1G_ItemGroup_Allplan = New ListViewGroup("Nemetschek Allplan (" & Allpl_Version & ")", HorizontalAlignment.Left) : L1G_ItemGroup_Allplan.Name = "Allplan"
      Dim L1G_ItemGroup_LG = New ListViewGroup("syrora ListenGenerator | AttributEditor", HorizontalAlignment.Left) : L1G_ItemGroup_LG.Name = "LG"
      ' The LG header gains a version suffix only when LG_Version is non-empty.
      If LG_Version <> "" Then L1G_ItemGroup_LG.Header = "syrora ListenGenerator | AttributEditor (" & LG_Version & ")"
      Dim L1G_ItemGroup_Lizenz = New ListViewGroup(ProduktName & " Lizenz", HorizontalAlignment.Left) : L1G_ItemGroup_Lizenz.Name = "Lizenz"
      a3_LV.Groups.Add(L1G_ItemGroup_Allplan)
      a3_LV.Groups.Add(L1G_ItemGroup_LG)
      a3_LV.Groups.Add(L1G_ItemGroup_Lizenz)


      ' Each folder row holds three cells: description, an empty Icon cell covered by an embedded
      ' PictureBox, and a Path cell.
      Dim A3_Item As ListViewItem
      Dim A3_SubItem As ListViewItem.ListViewSubItem
      Dim A3_FolderIcon As PictureBox
      Dim A3_Path As ListViewItem.ListViewSubItem
      ' Rows z01 to z16 are added in order. The third argument of every AddEmbeddedControl call
      ' below matches the row's position in a3_LV.Items (z01 is 0, z06 is 5, z09 is 8), so
      ' inserting or removing a row means renumbering those calls.
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Allplan
         .Name = "z01" : .Text = "Programmordner" : .Tag = ""
         .UseItemStyleForSubItems = False
         ' Cell 1 stays empty text because the folder icon is embedded over it.
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         ' The Path cell's Tag keeps the full path and its Text a form shortened by PathShorten to
         ' the path column's width. At this point .SubItems(2) is the cell just added, so its Font
         ' is A3_Path's font.
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = Allpl_PathProgram & "\PRG" : A3_Path.Text = PathShorten(Allpl_PathProgram & "\PRG", a3_LV.Columns(2).Width, .SubItems(2).Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      ' The icon carries the same full path in its Tag, which is also shown as its tooltip.
      A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
      a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 0)
      ' All folder icons share one click handler; the only per-icon data attached is the Tag with
      ' the full path.
      AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
      ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Allplan
         .Name = "z02" : .Text = "Allgemeine Programmdaten" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = Allpl_PathProgramData : A3_Path.Text = PathShorten(Allpl_PathProgramData, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
      a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 1)
      AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
      ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Allplan
         .Name = "z03" : .Text = "Zentraler Dateiablageordner" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = Allpl_PathNet : A3_Path.Text = PathShorten(Allpl_PathNet, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
      a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 2)
      AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
      ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Allplan
         .Name = "z04" : .Text = "Workgroupmanager" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = ""
         ' This row has no path or icon; its text is Ja (with ausgecheckt when also checked out)
         ' or Nein, depending on the two flags.
         If Allpl_Workgroup Then
            If Allpl_WorkgroupCheckedOut Then A3_Path.Text = "Ja (ausgecheckt)" Else A3_Path.Text = "Ja"
         Else
            A3_Path.Text = "Nein"
         End If
      End With
      a3_LV.Items.Add(A3_Item)
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Allplan
         ' A row with empty text that only adds vertical space at the end of the group.
         .Name = "z05" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
      End With
      a3_LV.Items.Add(A3_Item)

      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_LG
         .Name = "z06" : .Text = "Programmordner" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = LG_PRG : A3_Path.Text = PathShorten(LG_PRG, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      ' An LG folder gets an icon only when its path is non-empty; the row itself is always added,
      ' so the row positions stay fixed.
      If LG_PRG <> "" Then
         A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
         a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 5)
         AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
         ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      End If
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_LG
         .Name = "z07" : .Text = "Vorlagenordner" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = LG_DATA : A3_Path.Text = PathShorten(LG_DATA, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      If LG_DATA <> "" Then
         A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
         a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 6)
         AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
         ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      End If
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_LG
         .Name = "z08" : .Text = "AttributEditor Daten" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = LG_AE : A3_Path.Text = PathShorten(LG_AE, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      If LG_AE <> "" Then
         A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
         a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 7)
         AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
         ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      End If
      '-------------------------------------------------------------------------------------------------------------------------------------

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_LG
         .Name = "z09" : .Text = "AttributEditor Schnittstellen" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Tag = "" : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Tag = LG_GAEB : A3_Path.Text = PathShorten(LG_GAEB, a3_LV.Columns(2).Width, A3_Path.Font, LabelSize, 20)
      End With
      a3_LV.Items.Add(A3_Item)
      If LG_GAEB <> "" Then
         A3_FolderIcon = New PictureBox : A3_FolderIcon.Tag = A3_Path.Tag : A3_FolderIcon.Image = My.Resources.Res_Icons.dir1
         a3_LV.AddEmbeddedControl(A3_FolderIcon, 1, 8)
         AddHandler A3_FolderIcon.MouseClick, AddressOf a3_Folder_MouseClick
         ToolTip1.SetToolTip(A3_FolderIcon, A3_Path.Tag.ToString)
      End If
      '-------------------------------------------------------------------------------------------------------------------------------------
      If LG_PRG = "" Then
         ' With no LG program folder, a multi-line label is shown over the path column in place of
         ' the empty folder paths.
         a3_LGweb.Text = "Webseite für Informationen und" & vbNewLine & "Softwaredownload aufrufen" & vbNewLine & "[Testversion/Vollversion]"
         ' The label spans from the top of row z06 to the bottom of row z09, so it must be placed
         ' after z09 is added and takes its bounds from the list as laid out at this moment.
         a3_LGweb.Top = a3_LV.Items("z06").Bounds.Top
         ' Its Left skips the first two columns, starting at the list's Left plus their widths, so
         ' it lies over the Path column.
         a3_LGweb.Left = a3_LV.Left + a3_LV.Columns(0).Width + a3_LV.Columns(1).Width
         a3_LGweb.Width = a3_LV.Columns(2).Width
         a3_LGweb.Height = a3_LV.Items("z09").Bounds.Bottom - a3_LGweb.Top
         a3_LGweb.Visible = True
         '-------------------------------------------------------------------------------------------------------------------------------------
      End If

      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_LG
         ' Another empty row closing the LG group.
         .Name = "z10" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
      End With
      a3_LV.Items.Add(A3_Item)

      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z11" : .Text = "Kundennummer" : .Tag = ""
         .UseItemStyleForSubItems = False
      End With
      a3_LV.Items.Add(A3_Item)
      'Platz für Text reservieren
      a3_SN_HG.Left = a3_LV.Columns(0).Width + a3_LV.Columns(1).Width + 3
      ' The input background is placed over the path column of the most recently added row, z11.
      ' This must run right after z11 is added, because it reads the last item's bounds; +3 nudges
      ' it right of the column edge.
      a3_SN_HG.Top = a3_LV.Items(a3_LV.Items.Count - 1).Bounds.Top
      a3_SN_HG.Width = a3_LV.Columns(2).Width
      ' The background is one pixel taller than the input box, and the box fills the background's
      ' width.
      a3_SN_HG.Height = a3_SN.Height + 1
      a3_SN.Width = a3_SN_HG.Width

      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z12" : .Text = "Aktivierungscode" : .Tag = ""
         .UseItemStyleForSubItems = False
      End With
      a3_LV.Items.Add(A3_Item)
      'Platz für Text reservieren
      a3_FC_HG.Left = a3_LV.Columns(0).Width + a3_LV.Columns(1).Width + 3
      ' Same placement for the z12 row, again read from the last added item.
      a3_FC_HG.Top = a3_LV.Items(a3_LV.Items.Count - 1).Bounds.Top
      a3_FC_HG.Width = a3_LV.Columns(2).Width
      a3_FC_HG.Height = a3_FC.Height + 1
      ' The code box is narrowed by its own height to leave a square at the right edge. PWDview
      ' fills that square at Top 0 inside the background, e.g. width 262 and height 20 put a 20 x
      ' 20 PWDview at Left 242 and the box at width 242.
      a3_FC.Width = a3_FC_HG.Width - a3_FC.Height
      PWDview.Top = 0 : PWDview.Left = a3_FC_HG.Width - a3_FC.Height : PWDview.Width = a3_FC.Height : PWDview.Height = a3_FC.Height

      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z13" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
         ' Rows z13 to z16 get Icon and Path cells with empty text; nothing here fills them.
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Text = ""
      End With
      a3_LV.Items.Add(A3_Item)

      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z14" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Text = ""
         ' Bold is derived from the cell's current font, keeping its family and size.
         A3_Path.Font = New System.Drawing.Font(A3_Path.Font, FontStyle.Bold)
      End With
      a3_LV.Items.Add(A3_Item)
      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z15" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Text = ""
         A3_Path.Font = New System.Drawing.Font(A3_Path.Font, FontStyle.Bold)
      End With
      a3_LV.Items.Add(A3_Item)
      '-------------------------------------------------------------------------------------------------------------------------------------
      A3_Item = New ListViewItem()
      With A3_Item
         .Group = L1G_ItemGroup_Lizenz
         .Name = "z16" : .Text = "" : .Tag = ""
         .UseItemStyleForSubItems = False
         A3_SubItem = .SubItems.Add(.Name & "_Icon") : A3_SubItem.Text = ""
         A3_Path = .SubItems.Add(.Name & "_Path") : A3_Path.Text = ""
         A3_Path.Font = New System.Drawing.Font(A3_Path.Font, FontStyle.Bold)
      End With
      a3_LV.Items.Add(A3_Item)


      'Seite 4------------------------------------------------------------------------------
      'Load Listviewcontent
      a4_LV.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
         a4_Download.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         a4_Summe.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
      End If
      'Position:
      a4_Pan.Top = a1_Pan.Top
      ' Page 4 copies a1_Pan's rectangle.
      a4_Pan.Left = a1_Pan.Left
      a4_Pan.Height = a1_Pan.Height
      a4_Pan.Width = a1_Pan.Width
      a4_Pan.BackColor = a1_Pan.BackColor
      ' A full-height strip one scrollbar wide is pinned to the panel's right edge, in the panel's
      ' background colour.
      A4_Changer.BackColor = a1_Pan.BackColor : A4_Changer.Top = 0 : A4_Changer.Height = a4_Pan.Height : A4_Changer.Width = SystemInformation.VerticalScrollBarWidth : A4_Changer.Left = a4_Pan.Width - A4_Changer.Width
      ' The divider sits 35 pixels above the panel bottom; the list ends at it and the total row
      ' goes below it.
      a4_Linie.Top = a4_Pan.Height - 35
      a4_LV.Height = a4_Linie.Top - a4_LV.Top
      a4_LV.Tag = ""

      a4_LV.Columns.Add("Icon1", 16, HorizontalAlignment.Left)
      ' The width of 10 is only a placeholder; after all columns exist, the description column
      ' gets the list width minus the other fixed widths (16 + 60 + 60 + 18 + 18 + 90 = 262) and
      ' 30 more, e.g. width 500 gives 208.
      a4_LV.Columns.Add("Beschreibung", 10, HorizontalAlignment.Left)
      a4_LV.Columns.Add("VersionLOC", 60, HorizontalAlignment.Right)
      a4_LV.Columns.Add("VersioWEB", 60, HorizontalAlignment.Right)
      a4_LV.Columns.Add("Icon2", 18, HorizontalAlignment.Left)
      a4_LV.Columns.Add("Icon3", 18, HorizontalAlignment.Left)
      a4_LV.Columns.Add("Download", 90, HorizontalAlignment.Right)
      'Listview-Size:
      a4_LV.Columns(1).Width = a4_LV.Width - 16 - 60 - 60 - 18 - 18 - 90 - 30

      ' a4_Download starts after the 16-pixel icon column. Its width spans the description and
      ' both version columns: with list width 500, 500 - 16 - 18 - 18 - 90 - 30 = 328 = 208 + 60 +
      ' 60.
      a4_Download.Left = 16
      a4_Download.Top = a4_Linie.Top + 5
      a4_Download.Width = a4_LV.Width - 16 - 18 - 18 - 90 - 30
      ' a4_Summe starts past the two 18-pixel icon columns, under the Download column; in the same
      ' example 16 + 328 + 36 = 380.
      a4_Summe.Left = a4_Download.Left + a4_Download.Width + 18 + 18
      ' Vertically centres a4_Summe on a4_Download.
      a4_Summe.Top = CInt((a4_Download.Height - a4_Summe.Height) / 2) + a4_Download.Top
      ' Ends 34 pixels short of the list width, e.g. 500 - 380 - 34 = 86.
      a4_Summe.Width = a4_LV.Width - a4_Summe.Left - 30 - 4
      a4_Summe.Text = ""

      ' The total progress bar lies over a4_Summe, inset 2 pixels at top and bottom and 4 pixels
      ' wider.
      A4_PBgesamt.Left = a4_Summe.Left : A4_PBgesamt.Top = a4_Summe.Top + 2 : A4_PBgesamt.Height = a4_Summe.Height - 4 : A4_PBgesamt.Width = a4_Summe.Width + 4
      ' Maximum 100, with both colours set to Specialcolor.
      A4_PBgesamt.maximumValue = 100 : A4_PBgesamt.colorAverage = Specialcolor : A4_PBgesamt.colorValue = Specialcolor
      '------------------------------------------------------------------------------------
      '------------------------------------------------------------------------------------

      'Seite 5------------------------------------------------------------------------------
      A5_error.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
         ' LabelSize's height later sets the height of both page-5 labels.
         LabelSize.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         A5_MainLabel.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         A5_SubLabel.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         A5_Kopieren.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
         A5_Stoppen.Font = New Font("Microsoft Sans Serif", CInt(9 * Schriftgroesse))
      End If
      'Position:
      a5_Pan.Top = a1_Pan.Top
      ' Page 5 copies a1_Pan's rectangle.
      a5_Pan.Left = a1_Pan.Left
      a5_Pan.Height = a1_Pan.Height
      a5_Pan.Width = a1_Pan.Width
      a5_Pan.BackColor = a1_Pan.BackColor

      ' The main label starts 30 pixels down and is 10 pixels narrower than the panel. a5_Main
      ' sits directly under it, and every later element takes its Left and Width from this label.
      A5_MainLabel.Top = 30 : A5_MainLabel.Left = 0 : A5_MainLabel.Width = a5_Pan.Width - 10 : A5_MainLabel.Height = LabelSize.Height
      a5_Main.Top = A5_MainLabel.Top + A5_MainLabel.Height : a5_Main.Left = A5_MainLabel.Left : a5_Main.Width = A5_MainLabel.Width

      ' The sub label leaves one a5_Main height of space under a5_Main, and a5_Sub follows
      ' directly under the sub label.
      A5_SubLabel.Top = a5_Main.Top + a5_Main.Height + a5_Main.Height : A5_SubLabel.Left = A5_MainLabel.Left : A5_SubLabel.Width = A5_MainLabel.Width : A5_SubLabel.Height = LabelSize.Height
      a5_Sub.Top = A5_SubLabel.Top + A5_SubLabel.Height : a5_Sub.Left = A5_MainLabel.Left : a5_Sub.Width = A5_MainLabel.Width

      ' The button sits three a5_Sub heights below a5_Sub's top.
      A5_Kopieren.Top = a5_Sub.Top + a5_Sub.Height + a5_Sub.Height + a5_Sub.Height : A5_Kopieren.Left = A5_MainLabel.Left : A5_Kopieren.Width = 200
      ' A5_Stoppen takes exactly A5_Kopieren's position and width, so the two overlap.
      A5_Stoppen.Top = A5_Kopieren.Top : A5_Stoppen.Left = A5_Kopieren.Left : A5_Stoppen.Width = A5_Kopieren.Width

      ' The error list starts two a5_Sub heights below the buttons and fills the rest of the panel
      ' height.
      A5_error.Top = A5_Kopieren.Top + A5_Kopieren.Height + a5_Sub.Height + a5_Sub.Height : A5_error.Left = 0
      A5_error.Width = a5_Pan.Width - 10 : A5_error.Height = a5_Pan.Height - A5_error.Top
      A5_error.Columns.Add("Item", 120, HorizontalAlignment.Left)
      ' The File column gets the rest: width minus 120, minus one pixel per column and minus the
      ' scrollbar allowance.
      A5_error.Columns.Add("File", A5_error.Width - A5_error.Columns(0).Width - A5_error.Columns.Count - Scrollbalken, HorizontalAlignment.Left)

      ' Both bars are reset, given the value 0 and a maximum of 100.
      a5_Main.Reset() : a5_Main.AddValue(0) : a5_Main.maximumValue = 100
      a5_Sub.Reset() : a5_Sub.AddValue(0) : a5_Sub.maximumValue = 100

      A5_MainLabel.Text = "" : A5_MainLabel.Tag = ""
      ' The sub label starts with empty text and the Tag Kopiere.
      A5_SubLabel.Text = "" : A5_SubLabel.Tag = "Kopiere"

      'Seite 6------------------------------------------------------------------------------
      'Load Listviewcontent
      a6_LV.DoubleBuffered(True)
      'Font:
      If Schriftgroesse <> 1 Then
      End If
      'Position:
      a6_Pan.Top = a1_Pan.Top
      ' Page 6 copies a1_Pan's rectangle.
      a6_Pan.Left = a1_Pan.Left
      a6_Pan.Height = a1_Pan.Height
      a6_Pan.Width = a1_Pan.Width
      a6_Pan.BackColor = a1_Pan.BackColor
      a6_LV.Height = a6_Pan.Height - a6_LV.Top
      a6_LV.Columns.Add("Item", a6_LV.Width - Scrollbalken, HorizontalAlignment.Left)
      With a6_LV
         ' Same header-plus-rows filling as page 1, using the goodbye resource text and a group
         ' named GoodBye.
         Dim myText As String = ReplaceStrings(My.Resources.Res_Wizard.GoodBye_txt, True, False)
         Dim TextArray = TextToArray(myText, .Font, .Columns(0).Width)
         Dim LVG As New ListViewGroup(TextArray(0).Trim, HorizontalAlignment.Left) : LVG.Name = "GoodBye"
         .RemoveAllEmbeddedControls()
         .Groups.Clear()
         .Items.Clear()
         .Groups.Add(LVG)
         Dim LV1 As ListViewItem
         For j = 1 To UBound(TextArray)
            LV1 = New ListViewItem()
            With LV1
               .Group = LVG
               .Name = "Info" & j
               .Text = TextArray(j).Trim
               .Tag = ""
               .UseItemStyleForSubItems = False
            End With
            .Items.Add(LV1)
         Next
      End With

      'Start Seiteninhalt ----------------------------------------------------------------------------------------
      TabNr = 1
      ' Runs only after all six pages are built, with TabNr set to 1 just before.
      Tabschaltung()
   End Sub

End Class
