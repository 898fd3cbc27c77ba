<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelriVio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelriVio))
        Me.scrute = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SauveEcran = New System.Windows.Forms.Button()
        Me.quitter = New System.Windows.Forms.Button()
        Me.position = New System.Windows.Forms.Button()
        Me.MenuContextuel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.flotancre = New System.Windows.Forms.ToolStripMenuItem()
        Me.curseur = New System.Windows.Forms.ToolStripMenuItem()
        Me.Quitterc = New System.Windows.Forms.ToolStripMenuItem()
        Me.pointeur = New System.Windows.Forms.PictureBox()
        Me.sauvedlg = New System.Windows.Forms.SaveFileDialog()
        Me.MenuContextuel.SuspendLayout()
        CType(Me.pointeur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scrute
        '
        Me.scrute.Interval = 1
        '
        'SauveEcran
        '
        Me.SauveEcran.BackgroundImage = My.Resources.Resources.ecran
        Me.SauveEcran.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SauveEcran.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SauveEcran.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SauveEcran.Location = New System.Drawing.Point(5, 5)
        Me.SauveEcran.Name = "SauveEcran"
        Me.SauveEcran.Size = New System.Drawing.Size(40, 37)
        Me.SauveEcran.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.SauveEcran, "Sauvegarde de la totalité de l'écran graphique actuel ")
        Me.SauveEcran.UseVisualStyleBackColor = True
        '
        'quitter
        '
        Me.quitter.BackgroundImage = My.Resources.Resources.quitter
        Me.quitter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.quitter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.quitter.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.quitter.Location = New System.Drawing.Point(95, 5)
        Me.quitter.Name = "quitter"
        Me.quitter.Size = New System.Drawing.Size(40, 37)
        Me.quitter.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.quitter, "Quitter cet utilitaire")
        Me.quitter.UseVisualStyleBackColor = True
        '
        'position
        '
        Me.position.BackgroundImage = My.Resources.Resources.ancre
        Me.position.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.position.Cursor = System.Windows.Forms.Cursors.Hand
        Me.position.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.position.Location = New System.Drawing.Point(50, 5)
        Me.position.Name = "position"
        Me.position.Size = New System.Drawing.Size(40, 37)
        Me.position.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.position, "Pour ancrer la loupe à la place de la barre des tâches (Régler directement sa pl" & _
        "ace et sa hauteur...)")
        Me.position.UseVisualStyleBackColor = True
        '
        'MenuContextuel
        '
        Me.MenuContextuel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.flotancre, Me.curseur, Me.Quitterc})
        Me.MenuContextuel.Name = "MenuContextuel"
        Me.MenuContextuel.Size = New System.Drawing.Size(486, 70)
        '
        'flotancre
        '
        Me.flotancre.Checked = True
        Me.flotancre.CheckOnClick = True
        Me.flotancre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.flotancre.Image = My.Resources.Resources.loupe
        Me.flotancre.Name = "flotancre"
        Me.flotancre.Size = New System.Drawing.Size(485, 22)
        Me.flotancre.Text = "Ancrage ou non de la loupe (en place et dimensions de la barre des tâches actuelle)"
        '
        'curseur
        '
        Me.curseur.CheckOnClick = True
        Me.curseur.Image = My.Resources.Resources.fleche
        Me.curseur.Name = "curseur"
        Me.curseur.Size = New System.Drawing.Size(485, 22)
        Me.curseur.Text = "Affichage ou non du pointeur dans la loupe"
        '
        'Quitterc
        '
        Me.Quitterc.Image = My.Resources.Resources.quitter
        Me.Quitterc.Name = "Quitterc"
        Me.Quitterc.Size = New System.Drawing.Size(485, 22)
        Me.Quitterc.Text = "Quitter cette application"
        '
        'pointeur
        '
        Me.pointeur.BackColor = System.Drawing.Color.Transparent
        Me.pointeur.BackgroundImage = My.Resources.Resources.fleche
        Me.pointeur.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pointeur.Location = New System.Drawing.Point(141, 12)
        Me.pointeur.Name = "pointeur"
        Me.pointeur.Size = New System.Drawing.Size(24, 24)
        Me.pointeur.TabIndex = 4
        Me.pointeur.TabStop = False
        Me.pointeur.Visible = False
        '
        'sauvedlg
        '
        Me.sauvedlg.Filter = "Fichiers JPEG (*.jpg)|*.jpg"
        Me.sauvedlg.RestoreDirectory = True
        Me.sauvedlg.Title = "Sauvegarde d'e l'écran en Jpeg"
        '
        'SelriVio
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.LemonChiffon
        Me.CancelButton = Me.SauveEcran
        Me.ClientSize = New System.Drawing.Size(390, 69)
        Me.ContextMenuStrip = Me.MenuContextuel
        Me.Controls.Add(Me.SauveEcran)
        Me.Controls.Add(Me.quitter)
        Me.Controls.Add(Me.position)
        Me.Controls.Add(Me.pointeur)
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(40, 40)
        Me.Name = "SelriVio"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Loupe x .,. (Roulette) - Capture ... x ...  (touche ""S"")"
        Me.ToolTip1.SetToolTip(Me, "Loupe dimensionnable, flottante ou ancrable à la place de la barre des taches - Ca" & _
                "ptures partielles ou totales d'écrans - Menu contextuel avec le clic droit ")
        Me.TopMost = True
        Me.MenuContextuel.ResumeLayout(False)
        CType(Me.pointeur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents scrute As System.Windows.Forms.Timer
    Friend WithEvents SauveEcran As System.Windows.Forms.Button
    Friend WithEvents position As System.Windows.Forms.Button
    Friend WithEvents quitter As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuContextuel As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents curseur As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Quitterc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pointeur As System.Windows.Forms.PictureBox
    Friend WithEvents sauvedlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents flotancre As System.Windows.Forms.ToolStripMenuItem

End Class
