<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextPathSource = New System.Windows.Forms.TextBox()
        Me.TextPathDestination = New System.Windows.Forms.TextBox()
        Me.BountonParcourrirSource = New System.Windows.Forms.Button()
        Me.BountonParcourrirDestination = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ButtonConvertion = New System.Windows.Forms.Button()
        Me.LabelHaut = New System.Windows.Forms.Label()
        Me.LabelHautMax = New System.Windows.Forms.Label()
        Me.LabelHautMoy = New System.Windows.Forms.Label()
        Me.LabelSpeed = New System.Windows.Forms.Label()
        Me.LabelSpeedMax = New System.Windows.Forms.Label()
        Me.LabelSpeedMoy = New System.Windows.Forms.Label()
        Me.LabelSat = New System.Windows.Forms.Label()
        Me.LabelSatMax = New System.Windows.Forms.Label()
        Me.LabelSatMoy = New System.Windows.Forms.Label()
        Me.LabelTarget = New System.Windows.Forms.Label()
        Me.LabelTargetMax = New System.Windows.Forms.Label()
        Me.LabelTargetMoy = New System.Windows.Forms.Label()
        Me.LabelNbMesures = New System.Windows.Forms.Label()
        Me.LabelSatMin = New System.Windows.Forms.Label()
        Me.CheckBoxGoogleAuto = New System.Windows.Forms.CheckBox()
        Me.GroupBoxOptions = New System.Windows.Forms.GroupBox()
        Me.CheckBoxExportCSV = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGPSSticks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRCSticks = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTargetDistance = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTargetBearing = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNCFlag = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRollAngle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNickAngle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCompas = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRCQualite = New System.Windows.Forms.CheckBox()
        Me.CheckBoxVoltage = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTempsVol = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCourse = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAltitude = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSats = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSpeed = New System.Windows.Forms.CheckBox()
        Me.ButtonOuvert = New System.Windows.Forms.Button()
        Me.ComboBoxLangue = New System.Windows.Forms.ComboBox()
        Me.BountonParcourrirSourceDossier = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.TimerBar = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Source:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Destination:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextPathSource
        '
        Me.TextPathSource.Location = New System.Drawing.Point(94, 12)
        Me.TextPathSource.Name = "TextPathSource"
        Me.TextPathSource.Size = New System.Drawing.Size(173, 20)
        Me.TextPathSource.TabIndex = 2
        '
        'TextPathDestination
        '
        Me.TextPathDestination.Location = New System.Drawing.Point(94, 38)
        Me.TextPathDestination.Name = "TextPathDestination"
        Me.TextPathDestination.Size = New System.Drawing.Size(173, 20)
        Me.TextPathDestination.TabIndex = 3
        '
        'BountonParcourrirSource
        '
        Me.BountonParcourrirSource.Location = New System.Drawing.Point(273, 12)
        Me.BountonParcourrirSource.Name = "BountonParcourrirSource"
        Me.BountonParcourrirSource.Size = New System.Drawing.Size(63, 19)
        Me.BountonParcourrirSource.TabIndex = 4
        Me.BountonParcourrirSource.Text = "Parcourir..."
        Me.BountonParcourrirSource.UseVisualStyleBackColor = True
        '
        'BountonParcourrirDestination
        '
        Me.BountonParcourrirDestination.Location = New System.Drawing.Point(273, 38)
        Me.BountonParcourrirDestination.Name = "BountonParcourrirDestination"
        Me.BountonParcourrirDestination.Size = New System.Drawing.Size(123, 20)
        Me.BountonParcourrirDestination.TabIndex = 5
        Me.BountonParcourrirDestination.Text = "Parcourir..."
        Me.BountonParcourrirDestination.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "GPX|*.gpx"
        '
        'ButtonConvertion
        '
        Me.ButtonConvertion.Location = New System.Drawing.Point(305, 99)
        Me.ButtonConvertion.Name = "ButtonConvertion"
        Me.ButtonConvertion.Size = New System.Drawing.Size(78, 29)
        Me.ButtonConvertion.TabIndex = 6
        Me.ButtonConvertion.Text = "Convertion"
        Me.ButtonConvertion.UseVisualStyleBackColor = True
        '
        'LabelHaut
        '
        Me.LabelHaut.Location = New System.Drawing.Point(9, 160)
        Me.LabelHaut.Name = "LabelHaut"
        Me.LabelHaut.Size = New System.Drawing.Size(97, 13)
        Me.LabelHaut.TabIndex = 7
        Me.LabelHaut.Text = "   "
        Me.LabelHaut.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelHautMax
        '
        Me.LabelHautMax.Location = New System.Drawing.Point(9, 185)
        Me.LabelHautMax.Name = "LabelHautMax"
        Me.LabelHautMax.Size = New System.Drawing.Size(97, 13)
        Me.LabelHautMax.TabIndex = 8
        Me.LabelHautMax.Text = "   "
        '
        'LabelHautMoy
        '
        Me.LabelHautMoy.Location = New System.Drawing.Point(9, 210)
        Me.LabelHautMoy.Name = "LabelHautMoy"
        Me.LabelHautMoy.Size = New System.Drawing.Size(97, 13)
        Me.LabelHautMoy.TabIndex = 9
        Me.LabelHautMoy.Text = "   "
        '
        'LabelSpeed
        '
        Me.LabelSpeed.Location = New System.Drawing.Point(106, 160)
        Me.LabelSpeed.Name = "LabelSpeed"
        Me.LabelSpeed.Size = New System.Drawing.Size(97, 13)
        Me.LabelSpeed.TabIndex = 10
        Me.LabelSpeed.Text = "   "
        Me.LabelSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelSpeedMax
        '
        Me.LabelSpeedMax.Location = New System.Drawing.Point(106, 185)
        Me.LabelSpeedMax.Name = "LabelSpeedMax"
        Me.LabelSpeedMax.Size = New System.Drawing.Size(97, 13)
        Me.LabelSpeedMax.TabIndex = 11
        Me.LabelSpeedMax.Text = "   "
        '
        'LabelSpeedMoy
        '
        Me.LabelSpeedMoy.Location = New System.Drawing.Point(106, 210)
        Me.LabelSpeedMoy.Name = "LabelSpeedMoy"
        Me.LabelSpeedMoy.Size = New System.Drawing.Size(97, 13)
        Me.LabelSpeedMoy.TabIndex = 12
        Me.LabelSpeedMoy.Text = "   "
        '
        'LabelSat
        '
        Me.LabelSat.Location = New System.Drawing.Point(209, 160)
        Me.LabelSat.Name = "LabelSat"
        Me.LabelSat.Size = New System.Drawing.Size(97, 13)
        Me.LabelSat.TabIndex = 13
        Me.LabelSat.Text = "   "
        Me.LabelSat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelSatMax
        '
        Me.LabelSatMax.Location = New System.Drawing.Point(209, 185)
        Me.LabelSatMax.Name = "LabelSatMax"
        Me.LabelSatMax.Size = New System.Drawing.Size(97, 13)
        Me.LabelSatMax.TabIndex = 14
        Me.LabelSatMax.Text = "   "
        '
        'LabelSatMoy
        '
        Me.LabelSatMoy.Location = New System.Drawing.Point(209, 237)
        Me.LabelSatMoy.Name = "LabelSatMoy"
        Me.LabelSatMoy.Size = New System.Drawing.Size(97, 13)
        Me.LabelSatMoy.TabIndex = 15
        Me.LabelSatMoy.Text = "   "
        '
        'LabelTarget
        '
        Me.LabelTarget.Location = New System.Drawing.Point(312, 160)
        Me.LabelTarget.Name = "LabelTarget"
        Me.LabelTarget.Size = New System.Drawing.Size(97, 13)
        Me.LabelTarget.TabIndex = 16
        Me.LabelTarget.Text = "   "
        Me.LabelTarget.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelTargetMax
        '
        Me.LabelTargetMax.Location = New System.Drawing.Point(312, 185)
        Me.LabelTargetMax.Name = "LabelTargetMax"
        Me.LabelTargetMax.Size = New System.Drawing.Size(97, 13)
        Me.LabelTargetMax.TabIndex = 17
        Me.LabelTargetMax.Text = "   "
        '
        'LabelTargetMoy
        '
        Me.LabelTargetMoy.Location = New System.Drawing.Point(312, 210)
        Me.LabelTargetMoy.Name = "LabelTargetMoy"
        Me.LabelTargetMoy.Size = New System.Drawing.Size(97, 13)
        Me.LabelTargetMoy.TabIndex = 18
        Me.LabelTargetMoy.Text = "   "
        '
        'LabelNbMesures
        '
        Me.LabelNbMesures.Location = New System.Drawing.Point(12, 133)
        Me.LabelNbMesures.Name = "LabelNbMesures"
        Me.LabelNbMesures.Size = New System.Drawing.Size(397, 13)
        Me.LabelNbMesures.TabIndex = 19
        Me.LabelNbMesures.Text = "   "
        Me.LabelNbMesures.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelSatMin
        '
        Me.LabelSatMin.Location = New System.Drawing.Point(209, 210)
        Me.LabelSatMin.Name = "LabelSatMin"
        Me.LabelSatMin.Size = New System.Drawing.Size(97, 13)
        Me.LabelSatMin.TabIndex = 20
        Me.LabelSatMin.Text = "   "
        '
        'CheckBoxGoogleAuto
        '
        Me.CheckBoxGoogleAuto.Location = New System.Drawing.Point(109, 106)
        Me.CheckBoxGoogleAuto.Name = "CheckBoxGoogleAuto"
        Me.CheckBoxGoogleAuto.Size = New System.Drawing.Size(190, 17)
        Me.CheckBoxGoogleAuto.TabIndex = 21
        Me.CheckBoxGoogleAuto.Text = "Lance Google Earth auto"
        Me.CheckBoxGoogleAuto.UseVisualStyleBackColor = True
        '
        'GroupBoxOptions
        '
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxExportCSV)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxGPSSticks)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxRCSticks)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxTargetDistance)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxTargetBearing)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxNCFlag)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxRollAngle)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxNickAngle)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxCompas)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxRCQualite)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxVoltage)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxTempsVol)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxCourse)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxAltitude)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxSats)
        Me.GroupBoxOptions.Controls.Add(Me.CheckBoxSpeed)
        Me.GroupBoxOptions.Location = New System.Drawing.Point(438, 12)
        Me.GroupBoxOptions.Name = "GroupBoxOptions"
        Me.GroupBoxOptions.Size = New System.Drawing.Size(310, 210)
        Me.GroupBoxOptions.TabIndex = 22
        Me.GroupBoxOptions.TabStop = False
        Me.GroupBoxOptions.Text = "GroupBox1"
        '
        'CheckBoxExportCSV
        '
        Me.CheckBoxExportCSV.AutoSize = True
        Me.CheckBoxExportCSV.Location = New System.Drawing.Point(164, 186)
        Me.CheckBoxExportCSV.Name = "CheckBoxExportCSV"
        Me.CheckBoxExportCSV.Size = New System.Drawing.Size(80, 17)
        Me.CheckBoxExportCSV.TabIndex = 15
        Me.CheckBoxExportCSV.Text = "Export CSV"
        Me.CheckBoxExportCSV.UseVisualStyleBackColor = True
        '
        'CheckBoxGPSSticks
        '
        Me.CheckBoxGPSSticks.AutoSize = True
        Me.CheckBoxGPSSticks.Checked = True
        Me.CheckBoxGPSSticks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxGPSSticks.Location = New System.Drawing.Point(164, 163)
        Me.CheckBoxGPSSticks.Name = "CheckBoxGPSSticks"
        Me.CheckBoxGPSSticks.Size = New System.Drawing.Size(77, 17)
        Me.CheckBoxGPSSticks.TabIndex = 14
        Me.CheckBoxGPSSticks.Text = "GPSSticks"
        Me.CheckBoxGPSSticks.UseVisualStyleBackColor = True
        '
        'CheckBoxRCSticks
        '
        Me.CheckBoxRCSticks.AutoSize = True
        Me.CheckBoxRCSticks.Checked = True
        Me.CheckBoxRCSticks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRCSticks.Location = New System.Drawing.Point(164, 140)
        Me.CheckBoxRCSticks.Name = "CheckBoxRCSticks"
        Me.CheckBoxRCSticks.Size = New System.Drawing.Size(70, 17)
        Me.CheckBoxRCSticks.TabIndex = 13
        Me.CheckBoxRCSticks.Text = "RCSticks"
        Me.CheckBoxRCSticks.UseVisualStyleBackColor = True
        '
        'CheckBoxTargetDistance
        '
        Me.CheckBoxTargetDistance.AutoSize = True
        Me.CheckBoxTargetDistance.Checked = True
        Me.CheckBoxTargetDistance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTargetDistance.Location = New System.Drawing.Point(164, 117)
        Me.CheckBoxTargetDistance.Name = "CheckBoxTargetDistance"
        Me.CheckBoxTargetDistance.Size = New System.Drawing.Size(99, 17)
        Me.CheckBoxTargetDistance.TabIndex = 12
        Me.CheckBoxTargetDistance.Text = "TargetDistance"
        Me.CheckBoxTargetDistance.UseVisualStyleBackColor = True
        '
        'CheckBoxTargetBearing
        '
        Me.CheckBoxTargetBearing.AutoSize = True
        Me.CheckBoxTargetBearing.Checked = True
        Me.CheckBoxTargetBearing.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTargetBearing.Location = New System.Drawing.Point(164, 94)
        Me.CheckBoxTargetBearing.Name = "CheckBoxTargetBearing"
        Me.CheckBoxTargetBearing.Size = New System.Drawing.Size(93, 17)
        Me.CheckBoxTargetBearing.TabIndex = 11
        Me.CheckBoxTargetBearing.Text = "TargetBearing"
        Me.CheckBoxTargetBearing.UseVisualStyleBackColor = True
        '
        'CheckBoxNCFlag
        '
        Me.CheckBoxNCFlag.AutoSize = True
        Me.CheckBoxNCFlag.Checked = True
        Me.CheckBoxNCFlag.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxNCFlag.Location = New System.Drawing.Point(164, 71)
        Me.CheckBoxNCFlag.Name = "CheckBoxNCFlag"
        Me.CheckBoxNCFlag.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxNCFlag.TabIndex = 10
        Me.CheckBoxNCFlag.Text = "NCFlag"
        Me.CheckBoxNCFlag.UseVisualStyleBackColor = True
        '
        'CheckBoxRollAngle
        '
        Me.CheckBoxRollAngle.AutoSize = True
        Me.CheckBoxRollAngle.Checked = True
        Me.CheckBoxRollAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRollAngle.Location = New System.Drawing.Point(164, 48)
        Me.CheckBoxRollAngle.Name = "CheckBoxRollAngle"
        Me.CheckBoxRollAngle.Size = New System.Drawing.Size(71, 17)
        Me.CheckBoxRollAngle.TabIndex = 9
        Me.CheckBoxRollAngle.Text = "RollAngle"
        Me.CheckBoxRollAngle.UseVisualStyleBackColor = True
        '
        'CheckBoxNickAngle
        '
        Me.CheckBoxNickAngle.AutoSize = True
        Me.CheckBoxNickAngle.Checked = True
        Me.CheckBoxNickAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxNickAngle.Location = New System.Drawing.Point(164, 25)
        Me.CheckBoxNickAngle.Name = "CheckBoxNickAngle"
        Me.CheckBoxNickAngle.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxNickAngle.TabIndex = 8
        Me.CheckBoxNickAngle.Text = "NickAngle"
        Me.CheckBoxNickAngle.UseVisualStyleBackColor = True
        '
        'CheckBoxCompas
        '
        Me.CheckBoxCompas.AutoSize = True
        Me.CheckBoxCompas.Checked = True
        Me.CheckBoxCompas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCompas.Location = New System.Drawing.Point(19, 186)
        Me.CheckBoxCompas.Name = "CheckBoxCompas"
        Me.CheckBoxCompas.Size = New System.Drawing.Size(64, 17)
        Me.CheckBoxCompas.TabIndex = 7
        Me.CheckBoxCompas.Text = "Compas"
        Me.CheckBoxCompas.UseVisualStyleBackColor = True
        '
        'CheckBoxRCQualite
        '
        Me.CheckBoxRCQualite.AutoSize = True
        Me.CheckBoxRCQualite.Checked = True
        Me.CheckBoxRCQualite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRCQualite.Location = New System.Drawing.Point(19, 163)
        Me.CheckBoxRCQualite.Name = "CheckBoxRCQualite"
        Me.CheckBoxRCQualite.Size = New System.Drawing.Size(77, 17)
        Me.CheckBoxRCQualite.TabIndex = 6
        Me.CheckBoxRCQualite.Text = "RC Qualité"
        Me.CheckBoxRCQualite.UseVisualStyleBackColor = True
        '
        'CheckBoxVoltage
        '
        Me.CheckBoxVoltage.AutoSize = True
        Me.CheckBoxVoltage.Checked = True
        Me.CheckBoxVoltage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxVoltage.Location = New System.Drawing.Point(19, 140)
        Me.CheckBoxVoltage.Name = "CheckBoxVoltage"
        Me.CheckBoxVoltage.Size = New System.Drawing.Size(62, 17)
        Me.CheckBoxVoltage.TabIndex = 5
        Me.CheckBoxVoltage.Text = "Voltage"
        Me.CheckBoxVoltage.UseVisualStyleBackColor = True
        '
        'CheckBoxTempsVol
        '
        Me.CheckBoxTempsVol.AutoSize = True
        Me.CheckBoxTempsVol.Checked = True
        Me.CheckBoxTempsVol.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxTempsVol.Location = New System.Drawing.Point(19, 117)
        Me.CheckBoxTempsVol.Name = "CheckBoxTempsVol"
        Me.CheckBoxTempsVol.Size = New System.Drawing.Size(76, 17)
        Me.CheckBoxTempsVol.TabIndex = 4
        Me.CheckBoxTempsVol.Text = "Temps Vol"
        Me.CheckBoxTempsVol.UseVisualStyleBackColor = True
        '
        'CheckBoxCourse
        '
        Me.CheckBoxCourse.AutoSize = True
        Me.CheckBoxCourse.Checked = True
        Me.CheckBoxCourse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxCourse.Location = New System.Drawing.Point(19, 94)
        Me.CheckBoxCourse.Name = "CheckBoxCourse"
        Me.CheckBoxCourse.Size = New System.Drawing.Size(59, 17)
        Me.CheckBoxCourse.TabIndex = 3
        Me.CheckBoxCourse.Text = "Course"
        Me.CheckBoxCourse.UseVisualStyleBackColor = True
        '
        'CheckBoxAltitude
        '
        Me.CheckBoxAltitude.AutoSize = True
        Me.CheckBoxAltitude.Checked = True
        Me.CheckBoxAltitude.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxAltitude.Location = New System.Drawing.Point(19, 48)
        Me.CheckBoxAltitude.Name = "CheckBoxAltitude"
        Me.CheckBoxAltitude.Size = New System.Drawing.Size(61, 17)
        Me.CheckBoxAltitude.TabIndex = 2
        Me.CheckBoxAltitude.Text = "Altitude"
        Me.CheckBoxAltitude.UseVisualStyleBackColor = True
        '
        'CheckBoxSats
        '
        Me.CheckBoxSats.AutoSize = True
        Me.CheckBoxSats.Checked = True
        Me.CheckBoxSats.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSats.Location = New System.Drawing.Point(19, 71)
        Me.CheckBoxSats.Name = "CheckBoxSats"
        Me.CheckBoxSats.Size = New System.Drawing.Size(47, 17)
        Me.CheckBoxSats.TabIndex = 1
        Me.CheckBoxSats.Text = "Sats"
        Me.CheckBoxSats.UseVisualStyleBackColor = True
        '
        'CheckBoxSpeed
        '
        Me.CheckBoxSpeed.AutoSize = True
        Me.CheckBoxSpeed.Checked = True
        Me.CheckBoxSpeed.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxSpeed.Location = New System.Drawing.Point(19, 25)
        Me.CheckBoxSpeed.Name = "CheckBoxSpeed"
        Me.CheckBoxSpeed.Size = New System.Drawing.Size(60, 17)
        Me.CheckBoxSpeed.TabIndex = 0
        Me.CheckBoxSpeed.Text = "Vitesse"
        Me.CheckBoxSpeed.UseVisualStyleBackColor = True
        '
        'ButtonOuvert
        '
        Me.ButtonOuvert.Location = New System.Drawing.Point(402, 12)
        Me.ButtonOuvert.Name = "ButtonOuvert"
        Me.ButtonOuvert.Size = New System.Drawing.Size(26, 46)
        Me.ButtonOuvert.TabIndex = 23
        Me.ButtonOuvert.Text = ">>"
        Me.ButtonOuvert.UseVisualStyleBackColor = True
        '
        'ComboBoxLangue
        '
        Me.ComboBoxLangue.FormattingEnabled = True
        Me.ComboBoxLangue.Location = New System.Drawing.Point(637, 230)
        Me.ComboBoxLangue.Name = "ComboBoxLangue"
        Me.ComboBoxLangue.Size = New System.Drawing.Size(111, 21)
        Me.ComboBoxLangue.Sorted = True
        Me.ComboBoxLangue.TabIndex = 24
        '
        'BountonParcourrirSourceDossier
        '
        Me.BountonParcourrirSourceDossier.Location = New System.Drawing.Point(342, 13)
        Me.BountonParcourrirSourceDossier.Name = "BountonParcourrirSourceDossier"
        Me.BountonParcourrirSourceDossier.Size = New System.Drawing.Size(54, 19)
        Me.BountonParcourrirSourceDossier.TabIndex = 25
        Me.BountonParcourrirSourceDossier.Text = "Dossier..."
        Me.BountonParcourrirSourceDossier.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(95, 65)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 10)
        Me.ProgressBar1.TabIndex = 26
        Me.ProgressBar1.Visible = False
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(95, 81)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(300, 10)
        Me.ProgressBar2.TabIndex = 27
        Me.ProgressBar2.Visible = False
        '
        'TimerBar
        '
        Me.TimerBar.Interval = 1000
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 260)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.BountonParcourrirSourceDossier)
        Me.Controls.Add(Me.ComboBoxLangue)
        Me.Controls.Add(Me.ButtonOuvert)
        Me.Controls.Add(Me.GroupBoxOptions)
        Me.Controls.Add(Me.CheckBoxGoogleAuto)
        Me.Controls.Add(Me.LabelSatMin)
        Me.Controls.Add(Me.LabelNbMesures)
        Me.Controls.Add(Me.LabelTargetMoy)
        Me.Controls.Add(Me.LabelTargetMax)
        Me.Controls.Add(Me.LabelTarget)
        Me.Controls.Add(Me.LabelSatMoy)
        Me.Controls.Add(Me.LabelSatMax)
        Me.Controls.Add(Me.LabelSat)
        Me.Controls.Add(Me.LabelSpeedMoy)
        Me.Controls.Add(Me.LabelSpeedMax)
        Me.Controls.Add(Me.LabelSpeed)
        Me.Controls.Add(Me.LabelHautMoy)
        Me.Controls.Add(Me.LabelHautMax)
        Me.Controls.Add(Me.LabelHaut)
        Me.Controls.Add(Me.ButtonConvertion)
        Me.Controls.Add(Me.BountonParcourrirDestination)
        Me.Controls.Add(Me.BountonParcourrirSource)
        Me.Controls.Add(Me.TextPathDestination)
        Me.Controls.Add(Me.TextPathSource)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MK GPXtoKML"
        Me.GroupBoxOptions.ResumeLayout(False)
        Me.GroupBoxOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextPathSource As System.Windows.Forms.TextBox
    Friend WithEvents TextPathDestination As System.Windows.Forms.TextBox
    Friend WithEvents BountonParcourrirSource As System.Windows.Forms.Button
    Friend WithEvents BountonParcourrirDestination As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ButtonConvertion As System.Windows.Forms.Button
    Friend WithEvents LabelHaut As System.Windows.Forms.Label
    Friend WithEvents LabelHautMax As System.Windows.Forms.Label
    Friend WithEvents LabelHautMoy As System.Windows.Forms.Label
    Friend WithEvents LabelSpeed As System.Windows.Forms.Label
    Friend WithEvents LabelSpeedMax As System.Windows.Forms.Label
    Friend WithEvents LabelSpeedMoy As System.Windows.Forms.Label
    Friend WithEvents LabelSat As System.Windows.Forms.Label
    Friend WithEvents LabelSatMax As System.Windows.Forms.Label
    Friend WithEvents LabelSatMoy As System.Windows.Forms.Label
    Friend WithEvents LabelTarget As System.Windows.Forms.Label
    Friend WithEvents LabelTargetMax As System.Windows.Forms.Label
    Friend WithEvents LabelTargetMoy As System.Windows.Forms.Label
    Friend WithEvents LabelNbMesures As System.Windows.Forms.Label
    Friend WithEvents LabelSatMin As System.Windows.Forms.Label
    Friend WithEvents CheckBoxGoogleAuto As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxOptions As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAltitude As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSats As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRCQualite As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVoltage As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTempsVol As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCourse As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNickAngle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCompas As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTargetDistance As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTargetBearing As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxNCFlag As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRollAngle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGPSSticks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRCSticks As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOuvert As System.Windows.Forms.Button
    Friend WithEvents ComboBoxLangue As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxExportCSV As System.Windows.Forms.CheckBox
    Friend WithEvents BountonParcourrirSourceDossier As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents TimerBar As System.Windows.Forms.Timer

End Class
