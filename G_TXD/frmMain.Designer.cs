namespace G_TXD {
	partial class frmMain {
		/// <summary>
		/// The window's controls: the menus, the tool strip and the status strip; the archive tabs on
		/// the left; the texture properties above the render box on the right; the context menus of
		/// the texture lists and of the tabs; the file dialogs and the image lists.
		/// </summary>
		private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			this.mainMenu = new System.Windows.Forms.MenuStrip();
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.SB = new System.Windows.Forms.StatusStrip();
			this.SBMain = new System.Windows.Forms.ToolStripStatusLabel();
			this.SBProgress = new System.Windows.Forms.ToolStripProgressBar();
			this.SBCount = new System.Windows.Forms.ToolStripStatusLabel();
			this.SBGames = new System.Windows.Forms.ToolStripDropDownButton();
			this.SBDisplay = new System.Windows.Forms.ToolStripDropDownButton();
			this.fileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.newToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.openToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.openRecentToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent1ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent2ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent3ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent4ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent5ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent6ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent7ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent8ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent9ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.recent10ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator16 = new System.Windows.Forms.ToolStripSeparator();
			this.saveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.saveAsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.saveAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator11 = new System.Windows.Forms.ToolStripSeparator();
			this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.closeAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
			this.exitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.editToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.findToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator8 = new System.Windows.Forms.ToolStripSeparator();
			this.gameVersionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.gTA3ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.viceCityToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.sanAndreasToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator9 = new System.Windows.Forms.ToolStripSeparator();
			this.selectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.selectNoneToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.invertToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
			this.commandsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator10 = new System.Windows.Forms.ToolStripSeparator();
			this.extractToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
			this.textureAlphaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.quickExtractToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
			this.textureAlphaToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.extractAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.copyToToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator6 = new System.Windows.Forms.ToolStripSeparator();
			this.replaceToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator7 = new System.Windows.Forms.ToolStripSeparator();
			this.templatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.addToTemplatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.addFromTemplatesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.editToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem6 = new System.Windows.Forms.ToolStripMenuItem();
			this.invertToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
			this.addAlphaToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.generateMipMapsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.flipToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.flipHorizontallyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.flipVerticallyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.flipTextureToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.stepTXDToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.steveMTXDListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.dFFToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator13 = new System.Windows.Forms.ToolStripSeparator();
			this.archiveConverterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.archiveMergeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator12 = new System.Windows.Forms.ToolStripSeparator();
			this.compressAllTexturesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.optionsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.languageToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.styleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.blueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.silverToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.blackToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.office2003ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.iDE2005ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.plainToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.gridLinesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.autoLastOpenedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.confirmFileDeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.showExtraInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.invertMouseToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator15 = new System.Windows.Forms.ToolStripSeparator();
			this.setImageEditorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.associateWithTXDFilesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator27 = new System.Windows.Forms.ToolStripSeparator();
			this.resetToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.helpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.helpToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.updateToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.feedbackToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator14 = new System.Windows.Forms.ToolStripSeparator();
			this.aboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.debugToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.gatherDataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.advancedFuckAboutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteRecentFilesToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.addToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator17 = new System.Windows.Forms.ToolStripSeparator();
			this.extractToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureAlphaToolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
			this.quickExtractToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureAlphaToolStripMenuItem4 = new System.Windows.Forms.ToolStripMenuItem();
			this.extractAllToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.copyToToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator19 = new System.Windows.Forms.ToolStripSeparator();
			this.replaceToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.deleteToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator18 = new System.Windows.Forms.ToolStripSeparator();
			this.templatesToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.addToTemplatesToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.addFromTemplatesToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.editToolStripMenuItem2 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem7 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator22 = new System.Windows.Forms.ToolStripSeparator();
			this.invertToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.textureToolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
			this.alphaToolStripMenuItem5 = new System.Windows.Forms.ToolStripMenuItem();
			this.addAlphaToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.generateMipMapsToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.flipToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.flipHorizontallyToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.flipVerticallyToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator21 = new System.Windows.Forms.ToolStripSeparator();
			this.selectionToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.selectAllToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.selectNoneToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.invertSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.saveToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.saveAsToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.saveAllToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSeparator20 = new System.Windows.Forms.ToolStripSeparator();
			this.closeToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.closeAllToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
			this.toolStripSave = new System.Windows.Forms.ToolStripButton();
			this.toolStripClose = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator26 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripAddButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripExtractButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripQuickExtractButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripExtractAllButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripMipGen = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator23 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripReplaceButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripDeleteButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator24 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripSearchButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator25 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStrip3StepButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripTXDBuilderButton = new System.Windows.Forms.ToolStripButton();
			this.toolStripDFFButton = new System.Windows.Forms.ToolStripButton();
			this.SBGameGTA3 = new System.Windows.Forms.ToolStripMenuItem();
			this.SBGameVice = new System.Windows.Forms.ToolStripMenuItem();
			this.SBGameSA = new System.Windows.Forms.ToolStripMenuItem();
			this.SBDisplayMixture = new System.Windows.Forms.ToolStripMenuItem();
			this.SBDisplayAlpha = new System.Windows.Forms.ToolStripMenuItem();
			this.archiveContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.gamesImageList = new System.Windows.Forms.ImageList(this.components);
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.splitContainer2 = new System.Windows.Forms.SplitContainer();
			this.propertiesGB = new System.Windows.Forms.GroupBox();
			this.textureNameLabel = new System.Windows.Forms.Label();
			this.textureNameTextBox = new System.Windows.Forms.TextBox();
			this.textureNameCountLabel = new System.Windows.Forms.Label();
			this.alphaNameLabel = new System.Windows.Forms.Label();
			this.alphaNameTextBox = new System.Windows.Forms.TextBox();
			this.alphaNameCountLabel = new System.Windows.Forms.Label();
			this.alphaUsedCheckbox = new System.Windows.Forms.CheckBox();
			this.wrapLabelU = new System.Windows.Forms.Label();
			this.wrapDropListU = new System.Windows.Forms.ComboBox();
			this.wrapLabelV = new System.Windows.Forms.Label();
			this.wrapDropListV = new System.Windows.Forms.ComboBox();
			this.mipmapLabel = new System.Windows.Forms.Label();
			this.mipMapSlider = new System.Windows.Forms.TrackBar();
			this.renderBox = new System.Windows.Forms.PictureBox();
			this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
			this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
			this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
			this.archivesTabControl = new Crownwood.DotNetMagic.Controls.TabControl();
			this.mainMenu.SuspendLayout();
			this.toolStrip1.SuspendLayout();
			this.SB.SuspendLayout();
			this.archiveContextMenu.SuspendLayout();
			this.contextMenuStrip1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
			this.splitContainer2.Panel1.SuspendLayout();
			this.splitContainer2.Panel2.SuspendLayout();
			this.splitContainer2.SuspendLayout();
			this.propertiesGB.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.mipMapSlider)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.renderBox)).BeginInit();
			this.SuspendLayout();
			// mainMenu
			this.mainMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.fileToolStripMenuItem,
				this.editToolStripMenuItem,
				this.commandsToolStripMenuItem,
				this.toolsToolStripMenuItem,
				this.optionsToolStripMenuItem,
				this.helpToolStripMenuItem,
				this.debugToolStripMenuItem});
			this.mainMenu.Location = new System.Drawing.Point(0, 0);
			this.mainMenu.Name = "mainMenu";
			this.mainMenu.Size = new System.Drawing.Size(862, 24);
			// fileToolStripMenuItem
			this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.newToolStripMenuItem,
				this.toolStripSeparator1,
				this.openToolStripMenuItem,
				this.openRecentToolStripMenuItem,
				this.toolStripSeparator16,
				this.saveToolStripMenuItem,
				this.saveAsToolStripMenuItem,
				this.saveAllToolStripMenuItem,
				this.toolStripSeparator11,
				this.closeToolStripMenuItem,
				this.closeAllToolStripMenuItem,
				this.toolStripSeparator3,
				this.exitToolStripMenuItem});
			this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
			this.fileToolStripMenuItem.Text = "File";
			// newToolStripMenuItem
			this.newToolStripMenuItem.Image = global::G_TXD.Properties.Resources.new_16x16;
			this.newToolStripMenuItem.Name = "newToolStripMenuItem";
			this.newToolStripMenuItem.Text = "New";
			this.newToolStripMenuItem.Click += new System.EventHandler(this.newToolStripMenuItem_Click);
			// toolStripSeparator1
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			// openToolStripMenuItem
			this.openToolStripMenuItem.Image = global::G_TXD.Properties.Resources.folder_add_16x16;
			this.openToolStripMenuItem.Name = "openToolStripMenuItem";
			this.openToolStripMenuItem.Text = "Open";
			this.openToolStripMenuItem.Click += new System.EventHandler(this.openToolStripMenuItem_Click);
			// openRecentToolStripMenuItem
			this.openRecentToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.recent1ToolStripMenuItem,
				this.recent2ToolStripMenuItem,
				this.recent3ToolStripMenuItem,
				this.recent4ToolStripMenuItem,
				this.recent5ToolStripMenuItem,
				this.recent6ToolStripMenuItem,
				this.recent7ToolStripMenuItem,
				this.recent8ToolStripMenuItem,
				this.recent9ToolStripMenuItem,
				this.recent10ToolStripMenuItem});
			this.openRecentToolStripMenuItem.Image = global::G_TXD.Properties.Resources.stopwatch_16x16;
			this.openRecentToolStripMenuItem.Name = "openRecentToolStripMenuItem";
			this.openRecentToolStripMenuItem.Text = "Open Recent";
			// recent1ToolStripMenuItem
			this.recent1ToolStripMenuItem.Name = "recent1ToolStripMenuItem";
			this.recent1ToolStripMenuItem.Text = "none";
			this.recent1ToolStripMenuItem.Click += new System.EventHandler(this.recent1ToolStripMenuItem_Click);
			// recent2ToolStripMenuItem
			this.recent2ToolStripMenuItem.Name = "recent2ToolStripMenuItem";
			this.recent2ToolStripMenuItem.Text = "none";
			this.recent2ToolStripMenuItem.Click += new System.EventHandler(this.recent2ToolStripMenuItem_Click);
			// recent3ToolStripMenuItem
			this.recent3ToolStripMenuItem.Name = "recent3ToolStripMenuItem";
			this.recent3ToolStripMenuItem.Text = "none";
			this.recent3ToolStripMenuItem.Click += new System.EventHandler(this.recent3ToolStripMenuItem_Click);
			// recent4ToolStripMenuItem
			this.recent4ToolStripMenuItem.Name = "recent4ToolStripMenuItem";
			this.recent4ToolStripMenuItem.Text = "none";
			this.recent4ToolStripMenuItem.Click += new System.EventHandler(this.recent4ToolStripMenuItem_Click);
			// recent5ToolStripMenuItem
			this.recent5ToolStripMenuItem.Name = "recent5ToolStripMenuItem";
			this.recent5ToolStripMenuItem.Text = "none";
			this.recent5ToolStripMenuItem.Click += new System.EventHandler(this.recent5ToolStripMenuItem_Click);
			// recent6ToolStripMenuItem
			this.recent6ToolStripMenuItem.Name = "recent6ToolStripMenuItem";
			this.recent6ToolStripMenuItem.Text = "none";
			this.recent6ToolStripMenuItem.Click += new System.EventHandler(this.recent6ToolStripMenuItem_Click);
			// recent7ToolStripMenuItem
			this.recent7ToolStripMenuItem.Name = "recent7ToolStripMenuItem";
			this.recent7ToolStripMenuItem.Text = "none";
			this.recent7ToolStripMenuItem.Click += new System.EventHandler(this.recent7ToolStripMenuItem_Click);
			// recent8ToolStripMenuItem
			this.recent8ToolStripMenuItem.Name = "recent8ToolStripMenuItem";
			this.recent8ToolStripMenuItem.Text = "none";
			this.recent8ToolStripMenuItem.Click += new System.EventHandler(this.recent8ToolStripMenuItem_Click);
			// recent9ToolStripMenuItem
			this.recent9ToolStripMenuItem.Name = "recent9ToolStripMenuItem";
			this.recent9ToolStripMenuItem.Text = "none";
			this.recent9ToolStripMenuItem.Click += new System.EventHandler(this.recent9ToolStripMenuItem_Click);
			// recent10ToolStripMenuItem
			this.recent10ToolStripMenuItem.Name = "recent10ToolStripMenuItem";
			this.recent10ToolStripMenuItem.Text = "none";
			this.recent10ToolStripMenuItem.Click += new System.EventHandler(this.recent10ToolStripMenuItem_Click);
			// toolStripSeparator16
			this.toolStripSeparator16.Name = "toolStripSeparator16";
			// saveToolStripMenuItem
			this.saveToolStripMenuItem.Image = global::G_TXD.Properties.Resources.save_16x16;
			this.saveToolStripMenuItem.Name = "saveToolStripMenuItem";
			this.saveToolStripMenuItem.Text = "Save";
			this.saveToolStripMenuItem.Click += new System.EventHandler(this.saveToolStripMenuItem_Click);
			// saveAsToolStripMenuItem
			this.saveAsToolStripMenuItem.Image = global::G_TXD.Properties.Resources.save_as_16x16;
			this.saveAsToolStripMenuItem.Name = "saveAsToolStripMenuItem";
			this.saveAsToolStripMenuItem.Text = "Save As";
			this.saveAsToolStripMenuItem.Click += new System.EventHandler(this.saveAsToolStripMenuItem_Click);
			// saveAllToolStripMenuItem
			this.saveAllToolStripMenuItem.Image = global::G_TXD.Properties.Resources.save_all_16x16;
			this.saveAllToolStripMenuItem.Name = "saveAllToolStripMenuItem";
			this.saveAllToolStripMenuItem.Text = "Save All";
			this.saveAllToolStripMenuItem.Click += new System.EventHandler(this.saveAllToolStripMenuItem_Click);
			// toolStripSeparator11
			this.toolStripSeparator11.Name = "toolStripSeparator11";
			// closeToolStripMenuItem
			this.closeToolStripMenuItem.Image = global::G_TXD.Properties.Resources.close_16x16;
			this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
			this.closeToolStripMenuItem.Text = "Close";
			this.closeToolStripMenuItem.Click += new System.EventHandler(this.closeToolStripMenuItem_Click);
			// closeAllToolStripMenuItem
			this.closeAllToolStripMenuItem.Image = global::G_TXD.Properties.Resources.close_16x16;
			this.closeAllToolStripMenuItem.Name = "closeAllToolStripMenuItem";
			this.closeAllToolStripMenuItem.Text = "Close All";
			this.closeAllToolStripMenuItem.Click += new System.EventHandler(this.closeAllToolStripMenuItem_Click);
			// toolStripSeparator3
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			// exitToolStripMenuItem
			this.exitToolStripMenuItem.Image = global::G_TXD.Properties.Resources.cancel_16x16;
			this.exitToolStripMenuItem.Name = "exitToolStripMenuItem";
			this.exitToolStripMenuItem.Text = "Exit";
			this.exitToolStripMenuItem.Click += new System.EventHandler(this.exitToolStripMenuItem_Click);
			// editToolStripMenuItem
			this.editToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.findToolStripMenuItem,
				this.toolStripSeparator8,
				this.gameVersionToolStripMenuItem,
				this.toolStripSeparator9,
				this.selectionToolStripMenuItem});
			this.editToolStripMenuItem.Name = "editToolStripMenuItem";
			this.editToolStripMenuItem.Text = "Edit";
			// findToolStripMenuItem
			this.findToolStripMenuItem.Image = global::G_TXD.Properties.Resources.find_16x16;
			this.findToolStripMenuItem.Name = "findToolStripMenuItem";
			this.findToolStripMenuItem.Text = "Search";
			this.findToolStripMenuItem.Click += new System.EventHandler(this.findToolStripMenuItem_Click);
			// toolStripSeparator8
			this.toolStripSeparator8.Name = "toolStripSeparator8";
			// gameVersionToolStripMenuItem
			this.gameVersionToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.gTA3ToolStripMenuItem,
				this.viceCityToolStripMenuItem,
				this.sanAndreasToolStripMenuItem});
			this.gameVersionToolStripMenuItem.Image = global::G_TXD.Properties.Resources.sa_16;
			this.gameVersionToolStripMenuItem.Name = "gameVersionToolStripMenuItem";
			this.gameVersionToolStripMenuItem.Text = "Game Version";
			// gTA3ToolStripMenuItem
			this.gTA3ToolStripMenuItem.Image = global::G_TXD.Properties.Resources.gta3_16;
			this.gTA3ToolStripMenuItem.Name = "gTA3ToolStripMenuItem";
			this.gTA3ToolStripMenuItem.Text = "First game format";
			this.gTA3ToolStripMenuItem.Click += new System.EventHandler(this.gTA3ToolStripMenuItem_Click);
			// viceCityToolStripMenuItem
			this.viceCityToolStripMenuItem.Image = global::G_TXD.Properties.Resources.vc_16;
			this.viceCityToolStripMenuItem.Name = "viceCityToolStripMenuItem";
			this.viceCityToolStripMenuItem.Text = "Second game format";
			this.viceCityToolStripMenuItem.Click += new System.EventHandler(this.viceCityToolStripMenuItem_Click);
			// sanAndreasToolStripMenuItem
			this.sanAndreasToolStripMenuItem.Image = global::G_TXD.Properties.Resources.sa_16;
			this.sanAndreasToolStripMenuItem.Name = "sanAndreasToolStripMenuItem";
			this.sanAndreasToolStripMenuItem.Text = "Third game format";
			this.sanAndreasToolStripMenuItem.Click += new System.EventHandler(this.sanAndreasToolStripMenuItem_Click);
			// toolStripSeparator9
			this.toolStripSeparator9.Name = "toolStripSeparator9";
			// selectionToolStripMenuItem
			this.selectionToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.selectAllToolStripMenuItem,
				this.selectNoneToolStripMenuItem,
				this.invertToolStripMenuItem2});
			this.selectionToolStripMenuItem.Image = global::G_TXD.Properties.Resources.check_16x16;
			this.selectionToolStripMenuItem.Name = "selectionToolStripMenuItem";
			this.selectionToolStripMenuItem.Text = "Selection";
			// selectAllToolStripMenuItem
			this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
			this.selectAllToolStripMenuItem.Text = "Select All";
			this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
			// selectNoneToolStripMenuItem
			this.selectNoneToolStripMenuItem.Name = "selectNoneToolStripMenuItem";
			this.selectNoneToolStripMenuItem.Text = "Select None";
			this.selectNoneToolStripMenuItem.Click += new System.EventHandler(this.selectNoneToolStripMenuItem_Click);
			// invertToolStripMenuItem2
			this.invertToolStripMenuItem2.Name = "invertToolStripMenuItem2";
			this.invertToolStripMenuItem2.Text = "Invert Selection";
			this.invertToolStripMenuItem2.Click += new System.EventHandler(this.invertToolStripMenuItem2_Click);
			// commandsToolStripMenuItem
			this.commandsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.addToolStripMenuItem,
				this.toolStripSeparator10,
				this.extractToolStripMenuItem,
				this.quickExtractToolStripMenuItem,
				this.extractAllToolStripMenuItem,
				this.copyToToolStripMenuItem,
				this.toolStripSeparator6,
				this.replaceToolStripMenuItem,
				this.deleteToolStripMenuItem,
				this.toolStripSeparator7,
				this.templatesToolStripMenuItem,
				this.editToolStripMenuItem1,
				this.invertToolStripMenuItem,
				this.addAlphaToolStripMenuItem,
				this.generateMipMapsToolStripMenuItem,
				this.flipToolStripMenuItem,
				this.flipTextureToolStripMenuItem});
			this.commandsToolStripMenuItem.Name = "commandsToolStripMenuItem";
			this.commandsToolStripMenuItem.Text = "Commands";
			this.commandsToolStripMenuItem.Click += new System.EventHandler(this.commandsToolStripMenuItem_Click);
			// addToolStripMenuItem
			this.addToolStripMenuItem.Image = global::G_TXD.Properties.Resources.add_16x16;
			this.addToolStripMenuItem.Name = "addToolStripMenuItem";
			this.addToolStripMenuItem.Text = "Add";
			this.addToolStripMenuItem.Click += new System.EventHandler(this.addToolStripMenuItem_Click);
			// toolStripSeparator10
			this.toolStripSeparator10.Name = "toolStripSeparator10";
			// extractToolStripMenuItem
			this.extractToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem,
				this.alphaToolStripMenuItem,
				this.toolStripSeparator4,
				this.textureAlphaToolStripMenuItem});
			this.extractToolStripMenuItem.Image = global::G_TXD.Properties.Resources.export_16x16;
			this.extractToolStripMenuItem.Name = "extractToolStripMenuItem";
			this.extractToolStripMenuItem.Text = "Extract";
			this.extractToolStripMenuItem.Click += new System.EventHandler(this.extractToolStripMenuItem_Click);
			// textureToolStripMenuItem
			this.textureToolStripMenuItem.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem.Name = "textureToolStripMenuItem";
			this.textureToolStripMenuItem.Text = "Texture";
			this.textureToolStripMenuItem.Click += new System.EventHandler(this.textureToolStripMenuItem_Click);
			// alphaToolStripMenuItem
			this.alphaToolStripMenuItem.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem.Name = "alphaToolStripMenuItem";
			this.alphaToolStripMenuItem.Text = "Alpha";
			this.alphaToolStripMenuItem.Click += new System.EventHandler(this.alphaToolStripMenuItem_Click);
			// toolStripSeparator4
			this.toolStripSeparator4.Name = "toolStripSeparator4";
			// textureAlphaToolStripMenuItem
			this.textureAlphaToolStripMenuItem.Image = global::G_TXD.Properties.Resources.texture_alpha_16x16;
			this.textureAlphaToolStripMenuItem.Name = "textureAlphaToolStripMenuItem";
			this.textureAlphaToolStripMenuItem.Text = "Texture + Alpha";
			this.textureAlphaToolStripMenuItem.Click += new System.EventHandler(this.textureAlphaToolStripMenuItem_Click);
			// quickExtractToolStripMenuItem
			this.quickExtractToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem1,
				this.alphaToolStripMenuItem1,
				this.toolStripSeparator5,
				this.textureAlphaToolStripMenuItem1});
			this.quickExtractToolStripMenuItem.Image = global::G_TXD.Properties.Resources.flash_16x16;
			this.quickExtractToolStripMenuItem.Name = "quickExtractToolStripMenuItem";
			this.quickExtractToolStripMenuItem.Text = "Quick Extract";
			this.quickExtractToolStripMenuItem.Click += new System.EventHandler(this.quickExtractToolStripMenuItem_Click);
			// textureToolStripMenuItem1
			this.textureToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem1.Name = "textureToolStripMenuItem1";
			this.textureToolStripMenuItem1.Text = "Texture";
			this.textureToolStripMenuItem1.Click += new System.EventHandler(this.textureToolStripMenuItem1_Click);
			// alphaToolStripMenuItem1
			this.alphaToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem1.Name = "alphaToolStripMenuItem1";
			this.alphaToolStripMenuItem1.Text = "Alpha";
			this.alphaToolStripMenuItem1.Click += new System.EventHandler(this.alphaToolStripMenuItem1_Click);
			// toolStripSeparator5
			this.toolStripSeparator5.Name = "toolStripSeparator5";
			// textureAlphaToolStripMenuItem1
			this.textureAlphaToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.texture_alpha_16x16;
			this.textureAlphaToolStripMenuItem1.Name = "textureAlphaToolStripMenuItem1";
			this.textureAlphaToolStripMenuItem1.Text = "Texture + Alpha";
			this.textureAlphaToolStripMenuItem1.Click += new System.EventHandler(this.textureAlphaToolStripMenuItem1_Click);
			// extractAllToolStripMenuItem
			this.extractAllToolStripMenuItem.Image = global::G_TXD.Properties.Resources.export_all_16x16;
			this.extractAllToolStripMenuItem.Name = "extractAllToolStripMenuItem";
			this.extractAllToolStripMenuItem.Text = "Extract All";
			this.extractAllToolStripMenuItem.Click += new System.EventHandler(this.extractAllToolStripMenuItem_Click);
			// copyToToolStripMenuItem
			this.copyToToolStripMenuItem.Image = global::G_TXD.Properties.Resources.duplicate_16x16;
			this.copyToToolStripMenuItem.Name = "copyToToolStripMenuItem";
			this.copyToToolStripMenuItem.Text = "Copy To";
			// toolStripSeparator6
			this.toolStripSeparator6.Name = "toolStripSeparator6";
			// replaceToolStripMenuItem
			this.replaceToolStripMenuItem.Image = global::G_TXD.Properties.Resources.replace_16x16;
			this.replaceToolStripMenuItem.Name = "replaceToolStripMenuItem";
			this.replaceToolStripMenuItem.Text = "Replace";
			this.replaceToolStripMenuItem.Click += new System.EventHandler(this.replaceToolStripMenuItem_Click);
			// deleteToolStripMenuItem
			this.deleteToolStripMenuItem.Image = global::G_TXD.Properties.Resources.delete_16x16;
			this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
			this.deleteToolStripMenuItem.Text = "Delete";
			this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteToolStripMenuItem_Click);
			// toolStripSeparator7
			this.toolStripSeparator7.Name = "toolStripSeparator7";
			// templatesToolStripMenuItem
			this.templatesToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.addToTemplatesToolStripMenuItem,
				this.addFromTemplatesToolStripMenuItem});
			this.templatesToolStripMenuItem.Image = global::G_TXD.Properties.Resources.templates_16x16;
			this.templatesToolStripMenuItem.Name = "templatesToolStripMenuItem";
			this.templatesToolStripMenuItem.Text = "Templates";
			// addToTemplatesToolStripMenuItem
			this.addToTemplatesToolStripMenuItem.Image = global::G_TXD.Properties.Resources.up_arrow_16x16;
			this.addToTemplatesToolStripMenuItem.Name = "addToTemplatesToolStripMenuItem";
			this.addToTemplatesToolStripMenuItem.Text = "Add To Templates";
			this.addToTemplatesToolStripMenuItem.Click += new System.EventHandler(this.addToTemplatesToolStripMenuItem_Click);
			// addFromTemplatesToolStripMenuItem
			this.addFromTemplatesToolStripMenuItem.Image = global::G_TXD.Properties.Resources.down_arrow_16x16;
			this.addFromTemplatesToolStripMenuItem.Name = "addFromTemplatesToolStripMenuItem";
			this.addFromTemplatesToolStripMenuItem.Text = "Add From Templates";
			this.addFromTemplatesToolStripMenuItem.Click += new System.EventHandler(this.addFromTemplatesToolStripMenuItem_Click);
			// editToolStripMenuItem1
			this.editToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem6,
				this.alphaToolStripMenuItem6});
			this.editToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.edit_name_16x16;
			this.editToolStripMenuItem1.Name = "editToolStripMenuItem1";
			this.editToolStripMenuItem1.Text = "Edit";
			// textureToolStripMenuItem6
			this.textureToolStripMenuItem6.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem6.Name = "textureToolStripMenuItem6";
			this.textureToolStripMenuItem6.Text = "Texture";
			this.textureToolStripMenuItem6.Click += new System.EventHandler(this.textureToolStripMenuItem6_Click);
			// alphaToolStripMenuItem6
			this.alphaToolStripMenuItem6.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem6.Name = "alphaToolStripMenuItem6";
			this.alphaToolStripMenuItem6.Text = "Alpha";
			this.alphaToolStripMenuItem6.Click += new System.EventHandler(this.alphaToolStripMenuItem6_Click);
			// invertToolStripMenuItem
			this.invertToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem2,
				this.alphaToolStripMenuItem2});
			this.invertToolStripMenuItem.Image = global::G_TXD.Properties.Resources.swap_16x16;
			this.invertToolStripMenuItem.Name = "invertToolStripMenuItem";
			this.invertToolStripMenuItem.Text = "Invert";
			this.invertToolStripMenuItem.Click += new System.EventHandler(this.invertToolStripMenuItem_Click);
			// textureToolStripMenuItem2
			this.textureToolStripMenuItem2.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem2.Name = "textureToolStripMenuItem2";
			this.textureToolStripMenuItem2.Text = "Texture";
			this.textureToolStripMenuItem2.Click += new System.EventHandler(this.textureToolStripMenuItem2_Click);
			// alphaToolStripMenuItem2
			this.alphaToolStripMenuItem2.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem2.Name = "alphaToolStripMenuItem2";
			this.alphaToolStripMenuItem2.Text = "Alpha";
			this.alphaToolStripMenuItem2.Click += new System.EventHandler(this.alphaToolStripMenuItem2_Click);
			// addAlphaToolStripMenuItem
			this.addAlphaToolStripMenuItem.Image = global::G_TXD.Properties.Resources.add_alpha_16x16;
			this.addAlphaToolStripMenuItem.Name = "addAlphaToolStripMenuItem";
			this.addAlphaToolStripMenuItem.Text = "Add Alpha";
			this.addAlphaToolStripMenuItem.Click += new System.EventHandler(this.addAlphaToolStripMenuItem_Click);
			// generateMipMapsToolStripMenuItem
			this.generateMipMapsToolStripMenuItem.Image = global::G_TXD.Properties.Resources.mipmaps_16x16;
			this.generateMipMapsToolStripMenuItem.Name = "generateMipMapsToolStripMenuItem";
			this.generateMipMapsToolStripMenuItem.Text = "Generate Mip Maps";
			this.generateMipMapsToolStripMenuItem.Click += new System.EventHandler(this.generateMipMapsToolStripMenuItem_Click);
			// flipToolStripMenuItem
			this.flipToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.flipHorizontallyToolStripMenuItem,
				this.flipVerticallyToolStripMenuItem});
			this.flipToolStripMenuItem.Image = global::G_TXD.Properties.Resources.up_down_16x16;
			this.flipToolStripMenuItem.Name = "flipToolStripMenuItem";
			this.flipToolStripMenuItem.Text = "Flip";
			// flipHorizontallyToolStripMenuItem
			this.flipHorizontallyToolStripMenuItem.Image = global::G_TXD.Properties.Resources.left_right_16x16;
			this.flipHorizontallyToolStripMenuItem.Name = "flipHorizontallyToolStripMenuItem";
			this.flipHorizontallyToolStripMenuItem.Text = "Horizontally";
			this.flipHorizontallyToolStripMenuItem.Click += new System.EventHandler(this.flipHorizontallyToolStripMenuItem_Click);
			// flipVerticallyToolStripMenuItem
			this.flipVerticallyToolStripMenuItem.Image = global::G_TXD.Properties.Resources.up_down_16x161;
			this.flipVerticallyToolStripMenuItem.Name = "flipVerticallyToolStripMenuItem";
			this.flipVerticallyToolStripMenuItem.Text = "Vertically";
			this.flipVerticallyToolStripMenuItem.Click += new System.EventHandler(this.flipVerticallyToolStripMenuItem_Click);
			// flipTextureToolStripMenuItem
			this.flipTextureToolStripMenuItem.Image = global::G_TXD.Properties.Resources.up_down_16x16;
			this.flipTextureToolStripMenuItem.Visible = false;
			this.flipTextureToolStripMenuItem.Name = "flipTextureToolStripMenuItem";
			this.flipTextureToolStripMenuItem.Text = "Flip Texture";
			this.flipTextureToolStripMenuItem.Click += new System.EventHandler(this.flipTextureToolStripMenuItem_Click);
			// toolsToolStripMenuItem
			this.toolsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.stepTXDToolStripMenuItem,
				this.steveMTXDListToolStripMenuItem,
				this.dFFToolStripMenuItem,
				this.toolStripSeparator13,
				this.archiveConverterToolStripMenuItem,
				this.archiveMergeToolStripMenuItem,
				this.toolStripSeparator12,
				this.compressAllTexturesToolStripMenuItem});
			this.toolsToolStripMenuItem.Name = "toolsToolStripMenuItem";
			this.toolsToolStripMenuItem.Text = "Tools";
			// stepTXDToolStripMenuItem
			this.stepTXDToolStripMenuItem.Image = global::G_TXD.Properties.Resources._3steptxd_icon_16x16;
			this.stepTXDToolStripMenuItem.Name = "stepTXDToolStripMenuItem";
			this.stepTXDToolStripMenuItem.Text = "3-Step TXD";
			this.stepTXDToolStripMenuItem.Click += new System.EventHandler(this.stepTXDToolStripMenuItem_Click);
			// steveMTXDListToolStripMenuItem
			this.steveMTXDListToolStripMenuItem.Image = global::G_TXD.Properties.Resources.txdbuilder_16x16;
			this.steveMTXDListToolStripMenuItem.Name = "steveMTXDListToolStripMenuItem";
			this.steveMTXDListToolStripMenuItem.Text = "Builder List";
			this.steveMTXDListToolStripMenuItem.Click += new System.EventHandler(this.steveMTXDListToolStripMenuItem_Click);
			// dFFToolStripMenuItem
			this.dFFToolStripMenuItem.Image = global::G_TXD.Properties.Resources.dff_viewer_icon_16x16;
			this.dFFToolStripMenuItem.Name = "dFFToolStripMenuItem";
			this.dFFToolStripMenuItem.Text = "Model Texture Check";
			this.dFFToolStripMenuItem.Click += new System.EventHandler(this.dFFToolStripMenuItem_Click);
			// toolStripSeparator13
			this.toolStripSeparator13.Name = "toolStripSeparator13";
			// archiveConverterToolStripMenuItem
			this.archiveConverterToolStripMenuItem.Image = global::G_TXD.Properties.Resources.move_16x16;
			this.archiveConverterToolStripMenuItem.Name = "archiveConverterToolStripMenuItem";
			this.archiveConverterToolStripMenuItem.Text = "Archive Converter";
			this.archiveConverterToolStripMenuItem.Click += new System.EventHandler(this.archiveConverterToolStripMenuItem_Click);
			// archiveMergeToolStripMenuItem
			this.archiveMergeToolStripMenuItem.Image = global::G_TXD.Properties.Resources.blue_arrow_up_16x16;
			this.archiveMergeToolStripMenuItem.Name = "archiveMergeToolStripMenuItem";
			this.archiveMergeToolStripMenuItem.Text = "Archive Merge";
			this.archiveMergeToolStripMenuItem.Click += new System.EventHandler(this.archiveMergeToolStripMenuItem_Click);
			// toolStripSeparator12
			this.toolStripSeparator12.Name = "toolStripSeparator12";
			// compressAllTexturesToolStripMenuItem
			this.compressAllTexturesToolStripMenuItem.Image = global::G_TXD.Properties.Resources.pill_16x16;
			this.compressAllTexturesToolStripMenuItem.Name = "compressAllTexturesToolStripMenuItem";
			this.compressAllTexturesToolStripMenuItem.Text = "Compress All Textures";
			this.compressAllTexturesToolStripMenuItem.Click += new System.EventHandler(this.compressAllTexturesToolStripMenuItem_Click);
			// optionsToolStripMenuItem
			this.optionsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.languageToolStripMenuItem,
				this.styleToolStripMenuItem,
				this.toolStripSeparator2,
				this.gridLinesToolStripMenuItem,
				this.autoLastOpenedToolStripMenuItem,
				this.confirmFileDeleteToolStripMenuItem,
				this.showExtraInfoToolStripMenuItem,
				this.invertMouseToolStripMenuItem,
				this.toolStripSeparator15,
				this.setImageEditorToolStripMenuItem,
				this.associateWithTXDFilesToolStripMenuItem,
				this.toolStripSeparator27,
				this.resetToolStripMenuItem});
			this.optionsToolStripMenuItem.Name = "optionsToolStripMenuItem";
			this.optionsToolStripMenuItem.Text = "Options";
			// languageToolStripMenuItem
			this.languageToolStripMenuItem.Image = global::G_TXD.Properties.Resources.language_16x16;
			this.languageToolStripMenuItem.Name = "languageToolStripMenuItem";
			this.languageToolStripMenuItem.Text = "Language";
			// styleToolStripMenuItem
			this.styleToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.blueToolStripMenuItem,
				this.silverToolStripMenuItem,
				this.blackToolStripMenuItem,
				this.office2003ToolStripMenuItem,
				this.iDE2005ToolStripMenuItem,
				this.plainToolStripMenuItem});
			this.styleToolStripMenuItem.Image = global::G_TXD.Properties.Resources.view_16x16;
			this.styleToolStripMenuItem.Name = "styleToolStripMenuItem";
			this.styleToolStripMenuItem.Text = "Style";
			// blueToolStripMenuItem
			this.blueToolStripMenuItem.Name = "blueToolStripMenuItem";
			this.blueToolStripMenuItem.Text = "Blue";
			this.blueToolStripMenuItem.Click += new System.EventHandler(this.blueToolStripMenuItem_Click);
			// silverToolStripMenuItem
			this.silverToolStripMenuItem.Name = "silverToolStripMenuItem";
			this.silverToolStripMenuItem.Text = "Silver";
			this.silverToolStripMenuItem.Click += new System.EventHandler(this.silverToolStripMenuItem_Click);
			// blackToolStripMenuItem
			this.blackToolStripMenuItem.Name = "blackToolStripMenuItem";
			this.blackToolStripMenuItem.Text = "Black";
			this.blackToolStripMenuItem.Click += new System.EventHandler(this.blackToolStripMenuItem_Click);
			// office2003ToolStripMenuItem
			this.office2003ToolStripMenuItem.Name = "office2003ToolStripMenuItem";
			this.office2003ToolStripMenuItem.Text = "Classic";
			this.office2003ToolStripMenuItem.Click += new System.EventHandler(this.office2003ToolStripMenuItem_Click);
			// iDE2005ToolStripMenuItem
			this.iDE2005ToolStripMenuItem.Name = "iDE2005ToolStripMenuItem";
			this.iDE2005ToolStripMenuItem.Text = "IDE";
			this.iDE2005ToolStripMenuItem.Click += new System.EventHandler(this.iDE2005ToolStripMenuItem_Click);
			// plainToolStripMenuItem
			this.plainToolStripMenuItem.Name = "plainToolStripMenuItem";
			this.plainToolStripMenuItem.Text = "Plain";
			this.plainToolStripMenuItem.Click += new System.EventHandler(this.plainToolStripMenuItem_Click);
			// toolStripSeparator2
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			// gridLinesToolStripMenuItem
			this.gridLinesToolStripMenuItem.CheckOnClick = true;
			this.gridLinesToolStripMenuItem.Name = "gridLinesToolStripMenuItem";
			this.gridLinesToolStripMenuItem.Text = "Grid Lines";
			this.gridLinesToolStripMenuItem.Click += new System.EventHandler(this.gridLinesToolStripMenuItem_Click);
			// autoLastOpenedToolStripMenuItem
			this.autoLastOpenedToolStripMenuItem.CheckOnClick = true;
			this.autoLastOpenedToolStripMenuItem.Name = "autoLastOpenedToolStripMenuItem";
			this.autoLastOpenedToolStripMenuItem.Text = "Reopen Last Session";
			this.autoLastOpenedToolStripMenuItem.Click += new System.EventHandler(this.autoLastOpenedToolStripMenuItem_Click);
			// confirmFileDeleteToolStripMenuItem
			this.confirmFileDeleteToolStripMenuItem.CheckOnClick = true;
			this.confirmFileDeleteToolStripMenuItem.Name = "confirmFileDeleteToolStripMenuItem";
			this.confirmFileDeleteToolStripMenuItem.Text = "Confirm Delete";
			this.confirmFileDeleteToolStripMenuItem.Click += new System.EventHandler(this.confirmFileDeleteToolStripMenuItem_Click);
			// showExtraInfoToolStripMenuItem
			this.showExtraInfoToolStripMenuItem.Name = "showExtraInfoToolStripMenuItem";
			this.showExtraInfoToolStripMenuItem.Text = "Show Extra Info";
			this.showExtraInfoToolStripMenuItem.Click += new System.EventHandler(this.showExtraInfoToolStripMenuItem_Click);
			// invertMouseToolStripMenuItem
			this.invertMouseToolStripMenuItem.Name = "invertMouseToolStripMenuItem";
			this.invertMouseToolStripMenuItem.Text = "Invert Mouse";
			this.invertMouseToolStripMenuItem.Click += new System.EventHandler(this.invertMouseToolStripMenuItem_Click);
			// toolStripSeparator15
			this.toolStripSeparator15.Name = "toolStripSeparator15";
			// setImageEditorToolStripMenuItem
			this.setImageEditorToolStripMenuItem.Image = global::G_TXD.Properties.Resources.form_16x16;
			this.setImageEditorToolStripMenuItem.Name = "setImageEditorToolStripMenuItem";
			this.setImageEditorToolStripMenuItem.Text = "Set Image Editor";
			this.setImageEditorToolStripMenuItem.Click += new System.EventHandler(this.setImageEditorToolStripMenuItem_Click);
			// associateWithTXDFilesToolStripMenuItem
			this.associateWithTXDFilesToolStripMenuItem.Name = "associateWithTXDFilesToolStripMenuItem";
			this.associateWithTXDFilesToolStripMenuItem.Text = "Associate With .txd Files";
			this.associateWithTXDFilesToolStripMenuItem.Click += new System.EventHandler(this.associateWithTXDFilesToolStripMenuItem_Click);
			// toolStripSeparator27
			this.toolStripSeparator27.Name = "toolStripSeparator27";
			// resetToolStripMenuItem
			this.resetToolStripMenuItem.Image = global::G_TXD.Properties.Resources.green_arrow_left_16x16;
			this.resetToolStripMenuItem.Name = "resetToolStripMenuItem";
			this.resetToolStripMenuItem.Text = "Reset Layout";
			this.resetToolStripMenuItem.Click += new System.EventHandler(this.resetToolStripMenuItem_Click);
			// helpToolStripMenuItem
			this.helpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.helpToolStripMenuItem1,
				this.updateToolStripMenuItem,
				this.feedbackToolStripMenuItem,
				this.toolStripSeparator14,
				this.aboutToolStripMenuItem});
			this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
			this.helpToolStripMenuItem.Text = "Help";
			// helpToolStripMenuItem1
			this.helpToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.help_16x16;
			this.helpToolStripMenuItem1.Name = "helpToolStripMenuItem1";
			this.helpToolStripMenuItem1.Text = "Help";
			this.helpToolStripMenuItem1.Click += new System.EventHandler(this.helpToolStripMenuItem1_Click);
			// updateToolStripMenuItem
			this.updateToolStripMenuItem.Image = global::G_TXD.Properties.Resources.update_16x16;
			this.updateToolStripMenuItem.Name = "updateToolStripMenuItem";
			this.updateToolStripMenuItem.Text = "Update";
			this.updateToolStripMenuItem.Click += new System.EventHandler(this.updateToolStripMenuItem_Click);
			// feedbackToolStripMenuItem
			this.feedbackToolStripMenuItem.Image = global::G_TXD.Properties.Resources.feedback_16x16;
			this.feedbackToolStripMenuItem.Name = "feedbackToolStripMenuItem";
			this.feedbackToolStripMenuItem.Text = "Feedback";
			this.feedbackToolStripMenuItem.Click += new System.EventHandler(this.feedbackToolStripMenuItem_Click);
			// toolStripSeparator14
			this.toolStripSeparator14.Name = "toolStripSeparator14";
			// aboutToolStripMenuItem
			this.aboutToolStripMenuItem.Image = global::G_TXD.Properties.Resources.about_16x16;
			this.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem";
			this.aboutToolStripMenuItem.Text = "About";
			this.aboutToolStripMenuItem.Click += new System.EventHandler(this.aboutToolStripMenuItem_Click);
			// debugToolStripMenuItem
			this.debugToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.gatherDataToolStripMenuItem,
				this.advancedFuckAboutToolStripMenuItem,
				this.deleteRecentFilesToolStripMenuItem});
			this.debugToolStripMenuItem.Visible = false;
			this.debugToolStripMenuItem.Name = "debugToolStripMenuItem";
			this.debugToolStripMenuItem.Text = "Debug";
			// gatherDataToolStripMenuItem
			this.gatherDataToolStripMenuItem.Image = global::G_TXD.Properties.Resources.report_16x16;
			this.gatherDataToolStripMenuItem.Name = "gatherDataToolStripMenuItem";
			this.gatherDataToolStripMenuItem.Text = "Gather Data";
			this.gatherDataToolStripMenuItem.Click += new System.EventHandler(this.gatherDataToolStripMenuItem_Click);
			// advancedFuckAboutToolStripMenuItem
			this.advancedFuckAboutToolStripMenuItem.Image = global::G_TXD.Properties.Resources.form_16x16;
			this.advancedFuckAboutToolStripMenuItem.Name = "advancedFuckAboutToolStripMenuItem";
			this.advancedFuckAboutToolStripMenuItem.Text = "Advanced";
			this.advancedFuckAboutToolStripMenuItem.Click += new System.EventHandler(this.advancedFuckAboutToolStripMenuItem_Click);
			// deleteRecentFilesToolStripMenuItem
			this.deleteRecentFilesToolStripMenuItem.Image = global::G_TXD.Properties.Resources.delete_16x16;
			this.deleteRecentFilesToolStripMenuItem.Name = "deleteRecentFilesToolStripMenuItem";
			this.deleteRecentFilesToolStripMenuItem.Text = "Delete Recent Files";
			this.deleteRecentFilesToolStripMenuItem.Click += new System.EventHandler(this.deleteRecentFilesToolStripMenuItem_Click);
			// toolStrip1
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.toolStripSave,
				this.toolStripClose,
				this.toolStripSeparator26,
				this.toolStripAddButton,
				this.toolStripExtractButton,
				this.toolStripQuickExtractButton,
				this.toolStripExtractAllButton,
				this.toolStripMipGen,
				this.toolStripSeparator23,
				this.toolStripReplaceButton,
				this.toolStripDeleteButton,
				this.toolStripSeparator24,
				this.toolStripSearchButton,
				this.toolStripSeparator25,
				this.toolStrip3StepButton,
				this.toolStripTXDBuilderButton,
				this.toolStripDFFButton});
			this.toolStrip1.Location = new System.Drawing.Point(0, 24);
			this.toolStrip1.Name = "toolStrip1";
			this.toolStrip1.Size = new System.Drawing.Size(862, 25);
			// toolStripSave
			this.toolStripSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripSave.Image = global::G_TXD.Properties.Resources.save_16x16;
			this.toolStripSave.Name = "toolStripSave";
			this.toolStripSave.Text = "Save";
			this.toolStripSave.Click += new System.EventHandler(this.toolStripSave_Click);
			// toolStripClose
			this.toolStripClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripClose.Image = global::G_TXD.Properties.Resources.close_16x16;
			this.toolStripClose.Name = "toolStripClose";
			this.toolStripClose.Text = "Close";
			this.toolStripClose.Click += new System.EventHandler(this.toolStripClose_Click);
			// toolStripSeparator26
			this.toolStripSeparator26.Name = "toolStripSeparator26";
			// toolStripAddButton
			this.toolStripAddButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripAddButton.Image = global::G_TXD.Properties.Resources.add_16x16;
			this.toolStripAddButton.Name = "toolStripAddButton";
			this.toolStripAddButton.Text = "Add";
			this.toolStripAddButton.Click += new System.EventHandler(this.toolStripAddButton_Click);
			// toolStripExtractButton
			this.toolStripExtractButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripExtractButton.Image = global::G_TXD.Properties.Resources.export_16x16;
			this.toolStripExtractButton.Name = "toolStripExtractButton";
			this.toolStripExtractButton.Text = "Extract";
			this.toolStripExtractButton.Click += new System.EventHandler(this.toolStripExtractButton_Click);
			// toolStripQuickExtractButton
			this.toolStripQuickExtractButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripQuickExtractButton.Image = global::G_TXD.Properties.Resources.flash_16x16;
			this.toolStripQuickExtractButton.Name = "toolStripQuickExtractButton";
			this.toolStripQuickExtractButton.Text = "Quick Extract";
			this.toolStripQuickExtractButton.Click += new System.EventHandler(this.toolStripQuickExtractButton_Click);
			// toolStripExtractAllButton
			this.toolStripExtractAllButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripExtractAllButton.Image = global::G_TXD.Properties.Resources.export_all_16x16;
			this.toolStripExtractAllButton.Name = "toolStripExtractAllButton";
			this.toolStripExtractAllButton.Text = "Extract All";
			this.toolStripExtractAllButton.Click += new System.EventHandler(this.toolStripExtractAllButton_Click);
			// toolStripMipGen
			this.toolStripMipGen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripMipGen.Image = global::G_TXD.Properties.Resources.mipmaps_16x16;
			this.toolStripMipGen.Name = "toolStripMipGen";
			this.toolStripMipGen.Text = "Generate Mip Maps";
			this.toolStripMipGen.Click += new System.EventHandler(this.toolStripMipGen_Click);
			// toolStripSeparator23
			this.toolStripSeparator23.Name = "toolStripSeparator23";
			// toolStripReplaceButton
			this.toolStripReplaceButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripReplaceButton.Image = global::G_TXD.Properties.Resources.replace_16x16;
			this.toolStripReplaceButton.Name = "toolStripReplaceButton";
			this.toolStripReplaceButton.Text = "Replace";
			this.toolStripReplaceButton.Click += new System.EventHandler(this.toolStripReplaceButton_Click);
			// toolStripDeleteButton
			this.toolStripDeleteButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripDeleteButton.Image = global::G_TXD.Properties.Resources.delete_16x16;
			this.toolStripDeleteButton.Name = "toolStripDeleteButton";
			this.toolStripDeleteButton.Text = "Delete";
			this.toolStripDeleteButton.Click += new System.EventHandler(this.toolStripDeleteButton_Click);
			// toolStripSeparator24
			this.toolStripSeparator24.Name = "toolStripSeparator24";
			// toolStripSearchButton
			this.toolStripSearchButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripSearchButton.Image = global::G_TXD.Properties.Resources.find_16x16;
			this.toolStripSearchButton.Name = "toolStripSearchButton";
			this.toolStripSearchButton.Text = "Search";
			this.toolStripSearchButton.Click += new System.EventHandler(this.toolStripSearchButton_Click);
			// toolStripSeparator25
			this.toolStripSeparator25.Name = "toolStripSeparator25";
			// toolStrip3StepButton
			this.toolStrip3StepButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStrip3StepButton.Image = global::G_TXD.Properties.Resources._3steptxd_icon_16x16;
			this.toolStrip3StepButton.Name = "toolStrip3StepButton";
			this.toolStrip3StepButton.Text = "3-Step TXD";
			this.toolStrip3StepButton.Click += new System.EventHandler(this.toolStrip3StepButton_Click);
			// toolStripTXDBuilderButton
			this.toolStripTXDBuilderButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripTXDBuilderButton.Image = global::G_TXD.Properties.Resources.txdbuilder_16x16;
			this.toolStripTXDBuilderButton.Name = "toolStripTXDBuilderButton";
			this.toolStripTXDBuilderButton.Text = "Builder List";
			this.toolStripTXDBuilderButton.Click += new System.EventHandler(this.toolStripTXDBuilderButton_Click);
			// toolStripDFFButton
			this.toolStripDFFButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripDFFButton.Image = global::G_TXD.Properties.Resources.dff_viewer_icon_16x16;
			this.toolStripDFFButton.Name = "toolStripDFFButton";
			this.toolStripDFFButton.Text = "Model Texture Check";
			this.toolStripDFFButton.Click += new System.EventHandler(this.toolStripDFFButton_Click);
			// SB
			this.SB.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.SBMain,
				this.SBProgress,
				this.SBCount,
				this.SBGames,
				this.SBDisplay});
			this.SB.Location = new System.Drawing.Point(0, 591);
			this.SB.Name = "SB";
			this.SB.Size = new System.Drawing.Size(862, 22);
			// SBMain
			this.SBMain.Name = "SBMain";
			this.SBMain.Spring = true;
			this.SBMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// SBProgress
			this.SBProgress.Name = "SBProgress";
			this.SBProgress.Size = new System.Drawing.Size(200, 16);
			this.SBProgress.Visible = false;
			// SBCount
			this.SBCount.Name = "SBCount";
			this.SBCount.Text = "0 textures";
			// SBGames
			this.SBGames.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.SBGameGTA3,
				this.SBGameVice,
				this.SBGameSA});
			this.SBGames.Image = global::G_TXD.Properties.Resources.sa_16;
			this.SBGames.Name = "SBGames";
			this.SBGames.Text = "Game Version";
			// SBDisplay
			this.SBDisplay.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.SBDisplayMixture,
				this.SBDisplayAlpha});
			this.SBDisplay.Image = global::G_TXD.Properties.Resources.view_normal;
			this.SBDisplay.Name = "SBDisplay";
			this.SBDisplay.Text = "Display";
			// SBGameGTA3
			this.SBGameGTA3.Image = global::G_TXD.Properties.Resources.gta3_16;
			this.SBGameGTA3.Name = "SBGameGTA3";
			this.SBGameGTA3.Text = "First game format";
			this.SBGameGTA3.Click += new System.EventHandler(this.SBGameGTA3_Click);
			// SBGameVice
			this.SBGameVice.Image = global::G_TXD.Properties.Resources.vc_16;
			this.SBGameVice.Name = "SBGameVice";
			this.SBGameVice.Text = "Second game format";
			this.SBGameVice.Click += new System.EventHandler(this.SBGameVice_Click);
			// SBGameSA
			this.SBGameSA.Image = global::G_TXD.Properties.Resources.sa_16;
			this.SBGameSA.Name = "SBGameSA";
			this.SBGameSA.Text = "Third game format";
			this.SBGameSA.Click += new System.EventHandler(this.SBGameSA_Click);
			// SBDisplayMixture
			this.SBDisplayMixture.Image = global::G_TXD.Properties.Resources.view_normal;
			this.SBDisplayMixture.Name = "SBDisplayMixture";
			this.SBDisplayMixture.Text = "Texture";
			this.SBDisplayMixture.Click += new System.EventHandler(this.SBDisplayMixture_Click);
			// SBDisplayAlpha
			this.SBDisplayAlpha.Image = global::G_TXD.Properties.Resources.view_alpha;
			this.SBDisplayAlpha.Name = "SBDisplayAlpha";
			this.SBDisplayAlpha.Text = "Alpha";
			this.SBDisplayAlpha.Click += new System.EventHandler(this.SBDisplayAlpha_Click);
			// archiveContextMenu
			this.archiveContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.addToolStripMenuItem1,
				this.toolStripSeparator17,
				this.extractToolStripMenuItem1,
				this.quickExtractToolStripMenuItem1,
				this.extractAllToolStripMenuItem1,
				this.copyToToolStripMenuItem1,
				this.toolStripSeparator19,
				this.replaceToolStripMenuItem1,
				this.deleteToolStripMenuItem1,
				this.toolStripSeparator18,
				this.templatesToolStripMenuItem1,
				this.editToolStripMenuItem2,
				this.toolStripSeparator22,
				this.invertToolStripMenuItem1,
				this.addAlphaToolStripMenuItem1,
				this.generateMipMapsToolStripMenuItem1,
				this.flipToolStripMenuItem1,
				this.toolStripSeparator21,
				this.selectionToolStripMenuItem1});
			this.archiveContextMenu.Name = "archiveContextMenu";
			this.archiveContextMenu.Opening += new System.ComponentModel.CancelEventHandler(this.archiveContextMenu_Opening);
			// addToolStripMenuItem1
			this.addToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.add_16x16;
			this.addToolStripMenuItem1.Name = "addToolStripMenuItem1";
			this.addToolStripMenuItem1.Text = "Add";
			this.addToolStripMenuItem1.Click += new System.EventHandler(this.addToolStripMenuItem1_Click);
			// toolStripSeparator17
			this.toolStripSeparator17.Name = "toolStripSeparator17";
			// extractToolStripMenuItem1
			this.extractToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem3,
				this.alphaToolStripMenuItem3,
				this.textureAlphaToolStripMenuItem3});
			this.extractToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.export_16x16;
			this.extractToolStripMenuItem1.Name = "extractToolStripMenuItem1";
			this.extractToolStripMenuItem1.Text = "Extract";
			this.extractToolStripMenuItem1.Click += new System.EventHandler(this.extractToolStripMenuItem1_Click);
			// textureToolStripMenuItem3
			this.textureToolStripMenuItem3.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem3.Name = "textureToolStripMenuItem3";
			this.textureToolStripMenuItem3.Text = "Texture";
			this.textureToolStripMenuItem3.Click += new System.EventHandler(this.textureToolStripMenuItem3_Click);
			// alphaToolStripMenuItem3
			this.alphaToolStripMenuItem3.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem3.Name = "alphaToolStripMenuItem3";
			this.alphaToolStripMenuItem3.Text = "Alpha";
			this.alphaToolStripMenuItem3.Click += new System.EventHandler(this.alphaToolStripMenuItem3_Click);
			// textureAlphaToolStripMenuItem3
			this.textureAlphaToolStripMenuItem3.Image = global::G_TXD.Properties.Resources.texture_alpha_16x16;
			this.textureAlphaToolStripMenuItem3.Name = "textureAlphaToolStripMenuItem3";
			this.textureAlphaToolStripMenuItem3.Text = "Texture + Alpha";
			this.textureAlphaToolStripMenuItem3.Click += new System.EventHandler(this.textureAlphaToolStripMenuItem3_Click);
			// quickExtractToolStripMenuItem1
			this.quickExtractToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem4,
				this.alphaToolStripMenuItem4,
				this.textureAlphaToolStripMenuItem4});
			this.quickExtractToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.flash_16x16;
			this.quickExtractToolStripMenuItem1.Name = "quickExtractToolStripMenuItem1";
			this.quickExtractToolStripMenuItem1.Text = "Quick Extract";
			this.quickExtractToolStripMenuItem1.Click += new System.EventHandler(this.quickExtractToolStripMenuItem1_Click);
			// textureToolStripMenuItem4
			this.textureToolStripMenuItem4.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem4.Name = "textureToolStripMenuItem4";
			this.textureToolStripMenuItem4.Text = "Texture";
			this.textureToolStripMenuItem4.Click += new System.EventHandler(this.textureToolStripMenuItem4_Click);
			// alphaToolStripMenuItem4
			this.alphaToolStripMenuItem4.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem4.Name = "alphaToolStripMenuItem4";
			this.alphaToolStripMenuItem4.Text = "Alpha";
			this.alphaToolStripMenuItem4.Click += new System.EventHandler(this.alphaToolStripMenuItem4_Click);
			// textureAlphaToolStripMenuItem4
			this.textureAlphaToolStripMenuItem4.Image = global::G_TXD.Properties.Resources.texture_alpha_16x16;
			this.textureAlphaToolStripMenuItem4.Name = "textureAlphaToolStripMenuItem4";
			this.textureAlphaToolStripMenuItem4.Text = "Texture + Alpha";
			this.textureAlphaToolStripMenuItem4.Click += new System.EventHandler(this.textureAlphaToolStripMenuItem4_Click);
			// extractAllToolStripMenuItem1
			this.extractAllToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.export_all_16x16;
			this.extractAllToolStripMenuItem1.Name = "extractAllToolStripMenuItem1";
			this.extractAllToolStripMenuItem1.Text = "Extract All";
			this.extractAllToolStripMenuItem1.Click += new System.EventHandler(this.extractAllToolStripMenuItem1_Click);
			// copyToToolStripMenuItem1
			this.copyToToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.duplicate_16x16;
			this.copyToToolStripMenuItem1.Name = "copyToToolStripMenuItem1";
			this.copyToToolStripMenuItem1.Text = "Copy To";
			// toolStripSeparator19
			this.toolStripSeparator19.Name = "toolStripSeparator19";
			// replaceToolStripMenuItem1
			this.replaceToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.replace_16x16;
			this.replaceToolStripMenuItem1.Name = "replaceToolStripMenuItem1";
			this.replaceToolStripMenuItem1.Text = "Replace";
			this.replaceToolStripMenuItem1.Click += new System.EventHandler(this.replaceToolStripMenuItem1_Click);
			// deleteToolStripMenuItem1
			this.deleteToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.delete_16x16;
			this.deleteToolStripMenuItem1.Name = "deleteToolStripMenuItem1";
			this.deleteToolStripMenuItem1.Text = "Delete";
			this.deleteToolStripMenuItem1.Click += new System.EventHandler(this.deleteToolStripMenuItem1_Click);
			// toolStripSeparator18
			this.toolStripSeparator18.Name = "toolStripSeparator18";
			// templatesToolStripMenuItem1
			this.templatesToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.addToTemplatesToolStripMenuItem1,
				this.addFromTemplatesToolStripMenuItem1});
			this.templatesToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.templates_16x16;
			this.templatesToolStripMenuItem1.Name = "templatesToolStripMenuItem1";
			this.templatesToolStripMenuItem1.Text = "Templates";
			// addToTemplatesToolStripMenuItem1
			this.addToTemplatesToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.up_arrow_16x16;
			this.addToTemplatesToolStripMenuItem1.Name = "addToTemplatesToolStripMenuItem1";
			this.addToTemplatesToolStripMenuItem1.Text = "Add To Templates";
			this.addToTemplatesToolStripMenuItem1.Click += new System.EventHandler(this.addToTemplatesToolStripMenuItem1_Click);
			// addFromTemplatesToolStripMenuItem1
			this.addFromTemplatesToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.down_arrow_16x16;
			this.addFromTemplatesToolStripMenuItem1.Name = "addFromTemplatesToolStripMenuItem1";
			this.addFromTemplatesToolStripMenuItem1.Text = "Add From Templates";
			this.addFromTemplatesToolStripMenuItem1.Click += new System.EventHandler(this.addFromTemplatesToolStripMenuItem1_Click);
			// editToolStripMenuItem2
			this.editToolStripMenuItem2.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem7,
				this.alphaToolStripMenuItem7});
			this.editToolStripMenuItem2.Image = global::G_TXD.Properties.Resources.edit_name_16x16;
			this.editToolStripMenuItem2.Name = "editToolStripMenuItem2";
			this.editToolStripMenuItem2.Text = "Edit";
			// textureToolStripMenuItem7
			this.textureToolStripMenuItem7.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem7.Name = "textureToolStripMenuItem7";
			this.textureToolStripMenuItem7.Text = "Texture";
			this.textureToolStripMenuItem7.Click += new System.EventHandler(this.textureToolStripMenuItem7_Click);
			// alphaToolStripMenuItem7
			this.alphaToolStripMenuItem7.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem7.Name = "alphaToolStripMenuItem7";
			this.alphaToolStripMenuItem7.Text = "Alpha";
			this.alphaToolStripMenuItem7.Click += new System.EventHandler(this.alphaToolStripMenuItem7_Click);
			// toolStripSeparator22
			this.toolStripSeparator22.Name = "toolStripSeparator22";
			// invertToolStripMenuItem1
			this.invertToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.textureToolStripMenuItem5,
				this.alphaToolStripMenuItem5});
			this.invertToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.swap_16x16;
			this.invertToolStripMenuItem1.Name = "invertToolStripMenuItem1";
			this.invertToolStripMenuItem1.Text = "Invert";
			this.invertToolStripMenuItem1.Click += new System.EventHandler(this.invertToolStripMenuItem1_Click);
			// textureToolStripMenuItem5
			this.textureToolStripMenuItem5.Image = global::G_TXD.Properties.Resources.texture_16x16;
			this.textureToolStripMenuItem5.Name = "textureToolStripMenuItem5";
			this.textureToolStripMenuItem5.Text = "Texture";
			this.textureToolStripMenuItem5.Click += new System.EventHandler(this.textureToolStripMenuItem5_Click);
			// alphaToolStripMenuItem5
			this.alphaToolStripMenuItem5.Image = global::G_TXD.Properties.Resources.alpha_16x16;
			this.alphaToolStripMenuItem5.Name = "alphaToolStripMenuItem5";
			this.alphaToolStripMenuItem5.Text = "Alpha";
			this.alphaToolStripMenuItem5.Click += new System.EventHandler(this.alphaToolStripMenuItem5_Click);
			// addAlphaToolStripMenuItem1
			this.addAlphaToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.add_alpha_16x16;
			this.addAlphaToolStripMenuItem1.Name = "addAlphaToolStripMenuItem1";
			this.addAlphaToolStripMenuItem1.Text = "Add Alpha";
			this.addAlphaToolStripMenuItem1.Click += new System.EventHandler(this.addAlphaToolStripMenuItem1_Click);
			// generateMipMapsToolStripMenuItem1
			this.generateMipMapsToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.mipmaps_16x16;
			this.generateMipMapsToolStripMenuItem1.Name = "generateMipMapsToolStripMenuItem1";
			this.generateMipMapsToolStripMenuItem1.Text = "Generate Mip Maps";
			this.generateMipMapsToolStripMenuItem1.Click += new System.EventHandler(this.generateMipMapsToolStripMenuItem1_Click_1);
			// flipToolStripMenuItem1
			this.flipToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.flipHorizontallyToolStripMenuItem1,
				this.flipVerticallyToolStripMenuItem1});
			this.flipToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.up_down_16x16;
			this.flipToolStripMenuItem1.Name = "flipToolStripMenuItem1";
			this.flipToolStripMenuItem1.Text = "Flip";
			// flipHorizontallyToolStripMenuItem1
			this.flipHorizontallyToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.left_right_16x16;
			this.flipHorizontallyToolStripMenuItem1.Name = "flipHorizontallyToolStripMenuItem1";
			this.flipHorizontallyToolStripMenuItem1.Text = "Horizontally";
			this.flipHorizontallyToolStripMenuItem1.Click += new System.EventHandler(this.flipHorizontallyToolStripMenuItem1_Click);
			// flipVerticallyToolStripMenuItem1
			this.flipVerticallyToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.up_down_16x161;
			this.flipVerticallyToolStripMenuItem1.Name = "flipVerticallyToolStripMenuItem1";
			this.flipVerticallyToolStripMenuItem1.Text = "Vertically";
			this.flipVerticallyToolStripMenuItem1.Click += new System.EventHandler(this.flipVerticallyToolStripMenuItem1_Click);
			// toolStripSeparator21
			this.toolStripSeparator21.Name = "toolStripSeparator21";
			// selectionToolStripMenuItem1
			this.selectionToolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.selectAllToolStripMenuItem1,
				this.selectNoneToolStripMenuItem1,
				this.invertSelectionToolStripMenuItem});
			this.selectionToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.check_16x16;
			this.selectionToolStripMenuItem1.Name = "selectionToolStripMenuItem1";
			this.selectionToolStripMenuItem1.Text = "Selection";
			// selectAllToolStripMenuItem1
			this.selectAllToolStripMenuItem1.Name = "selectAllToolStripMenuItem1";
			this.selectAllToolStripMenuItem1.Text = "Select All";
			this.selectAllToolStripMenuItem1.Click += new System.EventHandler(this.selectAllToolStripMenuItem1_Click);
			// selectNoneToolStripMenuItem1
			this.selectNoneToolStripMenuItem1.Name = "selectNoneToolStripMenuItem1";
			this.selectNoneToolStripMenuItem1.Text = "Select None";
			this.selectNoneToolStripMenuItem1.Click += new System.EventHandler(this.selectNoneToolStripMenuItem1_Click);
			// invertSelectionToolStripMenuItem
			this.invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
			this.invertSelectionToolStripMenuItem.Text = "Invert Selection";
			this.invertSelectionToolStripMenuItem.Click += new System.EventHandler(this.invertSelectionToolStripMenuItem_Click);
			// contextMenuStrip1
			this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.saveToolStripMenuItem1,
				this.saveAsToolStripMenuItem1,
				this.saveAllToolStripMenuItem1,
				this.toolStripSeparator20,
				this.closeToolStripMenuItem1,
				this.closeAllToolStripMenuItem1});
			this.contextMenuStrip1.Name = "contextMenuStrip1";
			// saveToolStripMenuItem1
			this.saveToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.save_16x16;
			this.saveToolStripMenuItem1.Name = "saveToolStripMenuItem1";
			this.saveToolStripMenuItem1.Text = "Save";
			this.saveToolStripMenuItem1.Click += new System.EventHandler(this.saveToolStripMenuItem1_Click);
			// saveAsToolStripMenuItem1
			this.saveAsToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.save_as_16x16;
			this.saveAsToolStripMenuItem1.Name = "saveAsToolStripMenuItem1";
			this.saveAsToolStripMenuItem1.Text = "Save As";
			this.saveAsToolStripMenuItem1.Click += new System.EventHandler(this.saveAsToolStripMenuItem1_Click);
			// saveAllToolStripMenuItem1
			this.saveAllToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.save_all_16x16;
			this.saveAllToolStripMenuItem1.Name = "saveAllToolStripMenuItem1";
			this.saveAllToolStripMenuItem1.Text = "Save All";
			this.saveAllToolStripMenuItem1.Click += new System.EventHandler(this.saveAllToolStripMenuItem1_Click);
			// toolStripSeparator20
			this.toolStripSeparator20.Name = "toolStripSeparator20";
			// closeToolStripMenuItem1
			this.closeToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.close_16x16;
			this.closeToolStripMenuItem1.Name = "closeToolStripMenuItem1";
			this.closeToolStripMenuItem1.Text = "Close";
			this.closeToolStripMenuItem1.Click += new System.EventHandler(this.closeToolStripMenuItem1_Click);
			// closeAllToolStripMenuItem1
			this.closeAllToolStripMenuItem1.Image = global::G_TXD.Properties.Resources.close_16x16;
			this.closeAllToolStripMenuItem1.Name = "closeAllToolStripMenuItem1";
			this.closeAllToolStripMenuItem1.Text = "Close All";
			this.closeAllToolStripMenuItem1.Click += new System.EventHandler(this.closeAllToolStripMenuItem1_Click);
			// imageList1: the list rows' icons, 'blue' for a texture that uses alpha, 'orange' for one that does not
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
			this.imageList1.Images.Add("blue", global::G_TXD.Properties.Resources.texture_alpha_16x16);
			this.imageList1.Images.Add("orange", global::G_TXD.Properties.Resources.texture_16x16);
			// gamesImageList
			this.gamesImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit;
			this.gamesImageList.ImageSize = new System.Drawing.Size(16, 16);
			this.gamesImageList.Images.Add("gta3", global::G_TXD.Properties.Resources.gta3_16);
			this.gamesImageList.Images.Add("vc", global::G_TXD.Properties.Resources.vc_16);
			this.gamesImageList.Images.Add("sa", global::G_TXD.Properties.Resources.sa_16);
			// splitContainer1: the archive tabs on the left, the properties and the view on the right
			this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer1.Location = new System.Drawing.Point(0, 49);
			this.splitContainer1.Name = "splitContainer1";
			this.splitContainer1.Panel1.Controls.Add(this.archivesTabControl);
			this.splitContainer1.Panel2.Controls.Add(this.splitContainer2);
			this.splitContainer1.Size = new System.Drawing.Size(862, 542);
			this.splitContainer1.SplitterDistance = 342;
			// archivesTabControl
			this.archivesTabControl.AllowDrop = true;
			this.archivesTabControl.ContextMenuStrip = this.contextMenuStrip1;
			this.archivesTabControl.Dock = System.Windows.Forms.DockStyle.Fill;
			this.archivesTabControl.Name = "archivesTabControl";
			this.archivesTabControl.SelectionChanged += new Crownwood.DotNetMagic.Controls.SelectTabHandler(this.archivesTabControl_SelectionChanged);
			this.archivesTabControl.ClosePressed += new System.EventHandler(this.removePage);
			this.archivesTabControl.DragEnter += new System.Windows.Forms.DragEventHandler(this.fileDragEnter);
			this.archivesTabControl.DragDrop += new System.Windows.Forms.DragEventHandler(this.fileDrop);
			// splitContainer2: the properties above the view
			this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer2.Name = "splitContainer2";
			this.splitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal;
			this.splitContainer2.Panel1.Controls.Add(this.propertiesGB);
			this.splitContainer2.Panel2.Controls.Add(this.renderBox);
			this.splitContainer2.Size = new System.Drawing.Size(516, 542);
			this.splitContainer2.SplitterDistance = 170;
			// propertiesGB
			this.propertiesGB.Controls.Add(this.textureNameLabel);
			this.propertiesGB.Controls.Add(this.textureNameTextBox);
			this.propertiesGB.Controls.Add(this.textureNameCountLabel);
			this.propertiesGB.Controls.Add(this.alphaNameLabel);
			this.propertiesGB.Controls.Add(this.alphaNameTextBox);
			this.propertiesGB.Controls.Add(this.alphaNameCountLabel);
			this.propertiesGB.Controls.Add(this.alphaUsedCheckbox);
			this.propertiesGB.Controls.Add(this.wrapLabelU);
			this.propertiesGB.Controls.Add(this.wrapDropListU);
			this.propertiesGB.Controls.Add(this.wrapLabelV);
			this.propertiesGB.Controls.Add(this.wrapDropListV);
			this.propertiesGB.Controls.Add(this.mipmapLabel);
			this.propertiesGB.Controls.Add(this.mipMapSlider);
			this.propertiesGB.Dock = System.Windows.Forms.DockStyle.Fill;
			this.propertiesGB.Enabled = false;
			this.propertiesGB.Name = "propertiesGB";
			this.propertiesGB.TabStop = false;
			this.propertiesGB.Text = "Properties";
			// textureNameLabel
			this.textureNameLabel.AutoSize = true;
			this.textureNameLabel.Location = new System.Drawing.Point(8, 22);
			this.textureNameLabel.Name = "textureNameLabel";
			this.textureNameLabel.Text = "Texture name";
			// textureNameTextBox
			this.textureNameTextBox.Location = new System.Drawing.Point(96, 19);
			this.textureNameTextBox.MaxLength = 32;
			this.textureNameTextBox.Name = "textureNameTextBox";
			this.textureNameTextBox.Size = new System.Drawing.Size(200, 20);
			this.textureNameTextBox.TextChanged += new System.EventHandler(this.textureNameTextBox_TextChanged);
			// textureNameCountLabel
			this.textureNameCountLabel.AutoSize = true;
			this.textureNameCountLabel.Location = new System.Drawing.Point(302, 22);
			this.textureNameCountLabel.Name = "textureNameCountLabel";
			this.textureNameCountLabel.Text = "0/32";
			// alphaNameLabel
			this.alphaNameLabel.AutoSize = true;
			this.alphaNameLabel.Location = new System.Drawing.Point(8, 48);
			this.alphaNameLabel.Name = "alphaNameLabel";
			this.alphaNameLabel.Text = "Alpha name";
			// alphaNameTextBox
			this.alphaNameTextBox.Location = new System.Drawing.Point(96, 45);
			this.alphaNameTextBox.MaxLength = 32;
			this.alphaNameTextBox.Name = "alphaNameTextBox";
			this.alphaNameTextBox.Size = new System.Drawing.Size(200, 20);
			this.alphaNameTextBox.TextChanged += new System.EventHandler(this.alphaNameTextBox_TextChanged);
			// alphaNameCountLabel
			this.alphaNameCountLabel.AutoSize = true;
			this.alphaNameCountLabel.Location = new System.Drawing.Point(302, 48);
			this.alphaNameCountLabel.Name = "alphaNameCountLabel";
			this.alphaNameCountLabel.Text = "0/32";
			// alphaUsedCheckbox
			this.alphaUsedCheckbox.AutoSize = true;
			this.alphaUsedCheckbox.Location = new System.Drawing.Point(350, 21);
			this.alphaUsedCheckbox.Name = "alphaUsedCheckbox";
			this.alphaUsedCheckbox.Text = "Alpha used";
			this.alphaUsedCheckbox.CheckedChanged += new System.EventHandler(this.alphaUsedCheckbox_CheckedChanged);
			// wrapLabelU
			this.wrapLabelU.AutoSize = true;
			this.wrapLabelU.Location = new System.Drawing.Point(8, 76);
			this.wrapLabelU.Name = "wrapLabelU";
			this.wrapLabelU.Text = "Wrap U";
			// wrapDropListU: the position of each item is the wrap value stored in the texture
			this.wrapDropListU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.wrapDropListU.Items.AddRange(new object[] {
				"None",
				"Wrap",
				"Mirror",
				"Clamp",
				"Border"});
			this.wrapDropListU.Location = new System.Drawing.Point(96, 73);
			this.wrapDropListU.Name = "wrapDropListU";
			this.wrapDropListU.Size = new System.Drawing.Size(90, 21);
			this.wrapDropListU.SelectedIndexChanged += new System.EventHandler(this.wrapDropListU_SelectedIndexChanged);
			// wrapLabelV
			this.wrapLabelV.AutoSize = true;
			this.wrapLabelV.Location = new System.Drawing.Point(200, 76);
			this.wrapLabelV.Name = "wrapLabelV";
			this.wrapLabelV.Text = "Wrap V";
			// wrapDropListV
			this.wrapDropListV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.wrapDropListV.Items.AddRange(new object[] {
				"None",
				"Wrap",
				"Mirror",
				"Clamp",
				"Border"});
			this.wrapDropListV.Location = new System.Drawing.Point(256, 73);
			this.wrapDropListV.Name = "wrapDropListV";
			this.wrapDropListV.Size = new System.Drawing.Size(90, 21);
			this.wrapDropListV.SelectedIndexChanged += new System.EventHandler(this.wrapDropListV_SelectedIndexChanged);
			// mipmapLabel
			this.mipmapLabel.AutoSize = true;
			this.mipmapLabel.Location = new System.Drawing.Point(8, 104);
			this.mipmapLabel.Name = "mipmapLabel";
			this.mipmapLabel.Text = "Mip Map Level 0";
			// mipMapSlider
			this.mipMapSlider.Location = new System.Drawing.Point(8, 120);
			this.mipMapSlider.Maximum = 1;
			this.mipMapSlider.Name = "mipMapSlider";
			this.mipMapSlider.Size = new System.Drawing.Size(338, 45);
			this.mipMapSlider.Scroll += new System.EventHandler(this.mipMapSlider_Scroll);
			// renderBox
			this.renderBox.BackColor = System.Drawing.Color.Black;
			this.renderBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.renderBox.Name = "renderBox";
			this.renderBox.TabStop = false;
			this.renderBox.MouseDown += new System.Windows.Forms.MouseEventHandler(this.renderBox_MouseDown);
			this.renderBox.MouseMove += new System.Windows.Forms.MouseEventHandler(this.renderBox_MouseMove);
			this.renderBox.MouseUp += new System.Windows.Forms.MouseEventHandler(this.renderBox_MouseUp);
			// frmMain
			this.ClientSize = new System.Drawing.Size(862, 613);
			this.Controls.Add(this.splitContainer1);
			this.Controls.Add(this.toolStrip1);
			this.Controls.Add(this.SB);
			this.Controls.Add(this.mainMenu);
			this.MainMenuStrip = this.mainMenu;
			this.Name = "frmMain";
			this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
			this.Text = "G-TXD";
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.mainMenu.ResumeLayout(false);
			this.mainMenu.PerformLayout();
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			this.SB.ResumeLayout(false);
			this.SB.PerformLayout();
			this.archiveContextMenu.ResumeLayout(false);
			this.contextMenuStrip1.ResumeLayout(false);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
			this.splitContainer1.ResumeLayout(false);
			this.splitContainer2.Panel1.ResumeLayout(false);
			this.splitContainer2.Panel2.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
			this.splitContainer2.ResumeLayout(false);
			this.propertiesGB.ResumeLayout(false);
			this.propertiesGB.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.mipMapSlider)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.renderBox)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
	}
}
