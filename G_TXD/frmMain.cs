/*
 * Main window of a texture-archive viewer. The constructor creates the needed folders and a
 * default settings file, then starts a Direct3D renderer on the picture box. Only when a device
 * exists does it load sprites, settings, the recent-file list and languages, and open files named
 * on the command line. Once graphics start, Application.Idle calls renderer.render, which raises
 * OnRender. Its handler draws the selected texture of the selected archive tab, or the splash logo
 * when there is nothing to show. The drawn image is the colour image, an alpha texture or a
 * per-level copy from genMipTexture, chosen by displayMode, the texture's alpha flag and the
 * mip-map slider. On closing, window bounds and the open-archive count are written back, and the
 * form's textures and open archives are disposed.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using System.Text;
using CommonTools;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;

namespace G_TXD {
	public partial class frmMain : System.Windows.Forms.Form {
		private CommonTools.CommonTools commonTools = new CommonTools.CommonTools();
		/// <summary>
		/// The delegate subscribed to renderer.OnRender in the constructor; it is created only when
		/// initializeGraphics succeeds, so it stays null otherwise.
		/// </summary>
		private SimpleRenderer.RenderEvent renderCallback;
		/// <summary>
		/// Owns the Direct3D device that draws into renderBox; a null Device is how the
		/// constructor, frmMain_Load and the helpers tell that graphics start-up failed.
		/// </summary>
		private SimpleRenderer renderer;
		/// <summary>
		/// Key/value settings backed by config\G-TXD.gsys. The constructor creates it before
		/// checking for a device, so OnClosing can save it even when start-up failed.
		/// </summary>
		public settingsFile settings;
		/// <summary>
		/// Language strings looked up by key for status texts, for example in frmMain_Load and
		/// OnClosing.
		/// </summary>
		public settingsFile language;
		private bool updatingProperties;
		/// <summary>
		/// When true, renderNormal and renderAlpha call genMipTexture before drawing a mip level
		/// above 0, so the level copy is rebuilt on each frame that draws it.
		/// </summary>
		private bool genTexture;
		private bool moveMode;
		/// <summary>
		/// Created in initializeSpritesAndFilth once the device exists; all drawing in
		/// renderer_OnRender goes through one Begin/End pair on it per frame.
		/// </summary>
		private Sprite sprite;
		/// <summary>
		/// Index into the selected archive's Textures array; renderer_OnRender checks it against
		/// both ends of the array and shows the splash when it falls outside.
		/// </summary>
		private int selectedTexture;
		/// <summary>
		/// This selects what the view shows. Only renderMode.Alpha is tested, and it selects the
		/// alpha view.
		/// </summary>
		private int displayMode;//1-Texture, 2-Alpha, 3-Mixture
		private Point mouseStart;
		private Point mouseFinish;
		private lngFileRef[] lngFiles;
		/// <summary>
		/// One entry per archive tab, indexed by archivesTabControl.SelectedIndex; null when
		/// nothing has been opened, which OnClosing records as a recent count of 0.
		/// </summary>
		private Archive[] txdArchives;
		/// <summary>
		/// Logo loaded from gui\txd_logo.png and drawn when no texture can be shown; it stays null
		/// when the file is missing, and drawing it is then skipped.
		/// </summary>
		private Texture splash = null;
		private Texture tempTexture = null;
		/// <summary>
		/// Single-level copy of the chosen mip level of the current texture, built by genMipTexture
		/// and drawn in place of the full texture when the slider is above 0.
		/// </summary>
		private Texture MipTexture = null;
		/// <summary>
		/// Size of the last mip level copied; genMipTexture sets both width and height before
		/// creating MipTexture.
		/// </summary>
		private int width;
		private int height;
		/// <summary>
		/// Screen position of the drawn texture's top-left corner, in pixels; the colour view, the
		/// alpha view and the mip copies are all drawn there.
		/// </summary>
		private int xOffset = 10;
		private int yOffset = 10;
		/// <summary>
		/// Alpha view of the current texture. renderAlpha draws it at level 0, and genMipTexture
		/// reads its level at the slider's index in alpha mode.
		/// </summary>
		private Texture alphaTexture = null;
		private Color alphaSourceColor;//the color we want to replace
		private Color alphaAlphaColor;//what to replace it with.
		private int[,] alphaImageData;
		private int[,] newImageData;
		private int alphaX;
		private int alphaY;

		//dot net junk
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.PictureBox renderBox;
		private System.Windows.Forms.MenuStrip mainMenu;
		private System.Windows.Forms.ToolStripMenuItem fileToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem newToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
		private System.Windows.Forms.ToolStripMenuItem openToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem openRecentToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem closeToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
		private System.Windows.Forms.ToolStripMenuItem exitToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem editToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem findToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem extractToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
		private System.Windows.Forms.ToolStripMenuItem textureAlphaToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem quickExtractToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
		private System.Windows.Forms.ToolStripMenuItem textureAlphaToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator6;
		private System.Windows.Forms.ToolStripMenuItem extractAllToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator7;
		private System.Windows.Forms.ToolStripMenuItem replaceToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem gameVersionToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem gTA3ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem viceCityToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem sanAndreasToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator8;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator9;
		private System.Windows.Forms.ToolStripMenuItem invertToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem toolsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem stepTXDToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem steveMTXDListToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem dFFToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator13;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator12;
		private System.Windows.Forms.ToolStripMenuItem archiveConverterToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem archiveMergeToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem optionsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem languageToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem helpToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem helpToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem updateToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem feedbackToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator14;
		private System.Windows.Forms.ToolStripMenuItem aboutToolStripMenuItem;
		private System.Windows.Forms.StatusStrip SB;
		private System.Windows.Forms.ToolStripStatusLabel SBMain;
		/// <summary>
		/// Its SelectedIndex picks the entry of txdArchives to draw; -1 means no tab is selected
		/// and only the splash is shown.
		/// </summary>
		private Crownwood.DotNetMagic.Controls.TabControl archivesTabControl;
		public System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.ToolStripMenuItem recent1ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent2ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent3ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent4ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent5ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent6ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent7ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent8ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent9ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem recent10ToolStripMenuItem;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.SplitContainer splitContainer2;
		private System.Windows.Forms.GroupBox propertiesGB;
		private System.Windows.Forms.Label textureNameLabel;
		private System.Windows.Forms.TextBox alphaNameTextBox;
		private System.Windows.Forms.Label alphaNameLabel;
		private System.Windows.Forms.TextBox textureNameTextBox;
		private System.Windows.Forms.Label alphaNameCountLabel;
		private System.Windows.Forms.Label textureNameCountLabel;
		private System.Windows.Forms.CheckBox alphaUsedCheckbox;
		private System.Windows.Forms.ToolStripDropDownButton SBGames;
		private System.Windows.Forms.ImageList gamesImageList;
		private System.Windows.Forms.ToolStripMenuItem SBGameGTA3;
		private System.Windows.Forms.ToolStripMenuItem SBGameVice;
		private System.Windows.Forms.ToolStripMenuItem SBGameSA;
		private System.Windows.Forms.ToolStripDropDownButton SBDisplay;
		private System.Windows.Forms.ToolStripMenuItem SBDisplayAlpha;
		private System.Windows.Forms.ToolStripMenuItem SBDisplayMixture;
		private System.Windows.Forms.ToolStripStatusLabel SBCount;
		private System.Windows.Forms.ToolStripMenuItem autoLastOpenedToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem styleToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
		private System.Windows.Forms.ToolStripMenuItem gridLinesToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator15;
		private System.Windows.Forms.ToolStripMenuItem associateWithTXDFilesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem blueToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem silverToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem blackToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem office2003ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem iDE2005ToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem plainToolStripMenuItem;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator16;
		private System.Windows.Forms.ToolStripMenuItem saveToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem saveAsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem saveAllToolStripMenuItem;
		private System.Windows.Forms.ToolStripProgressBar SBProgress;
		private System.Windows.Forms.ToolStripMenuItem commandsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator17;
		private System.Windows.Forms.ToolStripMenuItem extractToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem textureAlphaToolStripMenuItem3;
		private System.Windows.Forms.ToolStripMenuItem quickExtractToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem textureAlphaToolStripMenuItem4;
		private System.Windows.Forms.ToolStripMenuItem extractAllToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator19;
		private System.Windows.Forms.ToolStripMenuItem replaceToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator18;
		private System.Windows.Forms.ToolStripMenuItem invertToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem5;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem5;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator21;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator22;
		public System.Windows.Forms.ContextMenuStrip archiveContextMenu;
		private System.Windows.Forms.ToolStripButton toolStripAddButton;
		private System.Windows.Forms.ToolStripButton toolStripExtractButton;
		private System.Windows.Forms.ToolStripButton toolStripQuickExtractButton;
		private System.Windows.Forms.ToolStripButton toolStripExtractAllButton;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator23;
		private System.Windows.Forms.ToolStripButton toolStripReplaceButton;
		private System.Windows.Forms.ToolStripButton toolStripDeleteButton;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator24;
		private System.Windows.Forms.ToolStripButton toolStripSearchButton;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator25;
		private System.Windows.Forms.ToolStripButton toolStrip3StepButton;
		private System.Windows.Forms.ToolStripButton toolStripTXDBuilderButton;
		private System.Windows.Forms.ToolStripButton toolStripDFFButton;
		private System.Windows.Forms.ToolStripMenuItem generateMipMapsToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem editToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem setImageEditorToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem6;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem6;
		private System.Windows.Forms.ToolStripMenuItem editToolStripMenuItem2;
		private System.Windows.Forms.ToolStripMenuItem textureToolStripMenuItem7;
		private System.Windows.Forms.ToolStripMenuItem alphaToolStripMenuItem7;
		private System.Windows.Forms.ToolStripMenuItem generateMipMapsToolStripMenuItem1;
		public System.Windows.Forms.OpenFileDialog openFileDialog1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator11;
		private System.Windows.Forms.ToolStripMenuItem closeAllToolStripMenuItem;
		private System.Windows.Forms.ComboBox wrapDropListU;
		private System.Windows.Forms.Label wrapLabelU;
		private System.Windows.Forms.ComboBox wrapDropListV;
		private System.Windows.Forms.Label wrapLabelV;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator10;
		private System.Windows.Forms.ToolStripMenuItem selectionToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem selectNoneToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem invertToolStripMenuItem2;
		private System.Windows.Forms.Label mipmapLabel;
		/// <summary>
		/// Its Value is the mip level shown: 0 draws the full texture directly, and higher values
		/// go through MipTexture.
		/// </summary>
		private System.Windows.Forms.TrackBar mipMapSlider;
		public System.Windows.Forms.SaveFileDialog saveFileDialog1;
		private System.Windows.Forms.ToolStripMenuItem templatesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addToTemplatesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addFromTemplatesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem templatesToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem addToTemplatesToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem addFromTemplatesToolStripMenuItem1;
		public System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
		private System.Windows.Forms.ToolStripMenuItem copyToToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem copyToToolStripMenuItem1;
		public System.Windows.Forms.ToolStripMenuItem confirmFileDeleteToolStripMenuItem;
		private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
		private System.Windows.Forms.ToolStripMenuItem saveToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem saveAsToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem saveAllToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator20;
		private System.Windows.Forms.ToolStripMenuItem closeToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem closeAllToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem showExtraInfoToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addAlphaToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem addAlphaToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem compressAllTexturesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem debugToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem deleteRecentFilesToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem gatherDataToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem advancedFuckAboutToolStripMenuItem;
		private System.Windows.Forms.ToolStripButton toolStripSave;
		private System.Windows.Forms.ToolStripButton toolStripClose;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator26;
		private System.Windows.Forms.ToolStripButton toolStripMipGen;
		private System.Windows.Forms.ToolStripMenuItem selectionToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem selectNoneToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem invertSelectionToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem flipTextureToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem flipToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem flipHorizontallyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem flipVerticallyToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem flipToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem flipHorizontallyToolStripMenuItem1;
		private System.Windows.Forms.ToolStripMenuItem flipVerticallyToolStripMenuItem1;
		private System.Windows.Forms.ToolStripSeparator toolStripSeparator27;
		private System.Windows.Forms.ToolStripMenuItem invertMouseToolStripMenuItem;
		private System.Windows.Forms.ToolStripMenuItem resetToolStripMenuItem;
		//end dot net junk

		//constructor
		public frmMain(string[] args) {
			// Designer controls must exist before the renderer is built, since it is given
			// renderBox to draw into.
			InitializeComponent();
			// Folders are made before files, because checkFiles writes into the config folder
			// created here.
			checkFolders();
			checkFiles();
			renderer = new SimpleRenderer(renderBox,this);
			// If initializeGraphics returns false, the render and idle hooks are never attached,
			// so no frame is ever drawn.
			if(renderer.initializeGraphics()) {
				renderCallback = new SimpleRenderer.RenderEvent(renderer_OnRender);
				renderer.OnRender += renderCallback;
				// Rendering is driven by Application.Idle, not by a timer or Paint: each idle pass
				// of the message loop draws one frame.
				Application.Idle += new EventHandler(this.Application_Idle);
			}
			// Settings are loaded even without a device, because the window bounds below and
			// OnClosing both use this object.
			settings = new settingsFile(Application.StartupPath + "\\config\\G-TXD.gsys");
			// Every step in this block needs the device or the language strings. Without a device
			// the whole block is skipped, and frmMain_Load then closes the form.
			if(renderer.Device != null) {//maintain a valid direct3d session
				SBGames.Image = SBGameSA.Image;
				initializeSpritesAndFilth();
				readSettings();
				populateRecentFileListing();
				readLanguages();
				// The language file is named by the language setting, a bare file name joined to
				// the language folder; the default settings file writes english.lng.
				setLanguage(Application.StartupPath + "\\language\\" + settings.getValue("language"));
				// Files from the command line are opened last, once sprites, settings, the recent
				// list and the language are in place.
				processArgs(args);
				archivesTabControl.ShowDropSelect = true;
			}
				//set last remembered form details
			this.Top = Convert.ToInt32(settings.getValue("top"));
			this.Left = Convert.ToInt32(settings.getValue("left"));
			this.Height = Convert.ToInt32(settings.getValue("height"));
			this.Width = Convert.ToInt32(settings.getValue("width"));
			splitContainer1.SplitterDistance = Convert.ToInt32(settings.getValue("splitterDistance"));
		}
		
		//Form / Form Object Events
		private void frmMain_Load(object sender, System.EventArgs e) {
			// Close() followed by Dispose() shuts the form down when Direct3D could not start; the
			// rest needs what the constructor set up only with a device (the language among it).
			if(renderer.Device == null) {
				MessageBox.Show("DirectX Failed to initalize.\r\nUnable to start G-TXD");
				Close();
				this.Dispose();
				return;
			}
			// Resuming needs the value to be exactly the string true; the default settings file
			// writes continue=true.
			if(settings.getValue("continue") == "true") {
				resumeWork();//continue the last working session
			}
			SBDisplay.Image = SBDisplayMixture.Image;
			SBCount.Text = "0 " + language.getValue("0024");
			// Both wrap lists start at their first entry before updateProperties fills in the
			// properties panel.
			wrapDropListU.SelectedIndex = 0;
			wrapDropListV.SelectedIndex = 0;
			updateProperties();//set the prpoerties page
			updateArchiveProperties();//sets the last page of the property walkthrough, no templates are in, and nothing is open yet.
			SBMain.Text = "G-TXD " + version + " " + language.getValue("0068");
		}

		/// <summary>
		/// Must run after the device exists, since both the sprite and the logo texture are created
		/// on renderer.Device. A missing logo file leaves splash null instead of failing.
		/// </summary>
		public void initializeSpritesAndFilth() {
			sprite = new Sprite(renderer.Device);
			if(File.Exists(Application.StartupPath + "\\gui\\txd_logo.png")) {
				splash = TextureLoader.FromFile(renderer.Device, Application.StartupPath + "\\gui\\txd_logo.png");
			}
		}

		protected override void OnClosing(System.ComponentModel.CancelEventArgs e) {
			// Runs first, so the user can still save while the archives and the device are alive.
			checkChanges();//prompts the user to save changes, if there are any
			
			//save settings
			if(txdArchives == null) {
				settings.setValue("recent", "0");
			} else {
				settings.setValue("recent", txdArchives.Length.ToString());
			}
			settings.setValue("left", this.Left.ToString());
			settings.setValue("top", this.Top.ToString());
			settings.setValue("height", this.Height.ToString());
			settings.setValue("width", this.Width.ToString());
			settings.setValue("splitterDistance", splitContainer1.SplitterDistance.ToString());
			
			// The file is written before anything is disposed, so the settings survive even if a
			// later Dispose throws.
			settings.saveFile();
			// No language is set when Direct3D failed at startup and Load closes the window.
			if(language != null) {
				SBMain.Text = language.getValue("0067");
			}
			// Temporary files are removed first; after that the renderer, each texture held by
			// this form that is not null, and each open archive are disposed in turn.
			deleteTemps();
			
			renderer.Dispose();
			
			if(tempTexture != null) {
				tempTexture.Dispose();
			}
			if(splash != null) {
				splash.Dispose();
			}
			if(MipTexture != null) {
				MipTexture.Dispose();
			}
			if(alphaTexture != null) {
				alphaTexture.Dispose();
			}
			
			if(txdArchives != null) {
				for (int i = 0; i < txdArchives.Length; i++) {
					txdArchives[i].Dispose();
				}
			}
			this.Dispose();
		}

		//directly called functions below this point

		public void acceptNewArgs(string[] args) {
			// Only the first argument is used, as the window caption; an empty array throws
			// IndexOutOfRangeException.
			this.Text = args[0];
		}

		//render function and support for it.

		private void renderer_OnRender(SimpleRenderer sender, SimpleRenderer.RenderEventArgs e) {
			// Begin is matched by an End on both the early-return path and the normal path, so the
			// sprite is closed on every frame.
			sprite.Begin(SpriteFlags.AlphaBlend);
			//exit if there is nothing to render.
			if(archivesTabControl.SelectedIndex == -1 || txdArchives == null || txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures == null || txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length == 0 || selectedTexture >= txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length || selectedTexture < 0) {
				if(splash != null) {
					// The splash is drawn at (10,10), the same as the default xOffset and yOffset.
					sprite.Draw2D(splash, new Point(0, 0), 0, new Point(10, 10), Color.White);
				}
				sprite.End();
				return;
			}
			// The alpha view is used only when the texture actually carries alpha. Otherwise the
			// alpha mode falls back to the normal drawing.
			if(displayMode == renderMode.Alpha && txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].UsingAlpha) {
				renderAlpha();
			} else {
				renderNormal();
			}
			sprite.End();
		}
		
		/// <summary>
		/// Level 0 draws the archive's own texture; any other level draws MipTexture. Example: with
		/// the slider at 2 and genTexture true, genMipTexture copies level 2 into a new texture,
		/// which is then drawn at (xOffset, yOffset).
		/// </summary>
		private void renderNormal() {
			if(mipMapSlider.Value == 0) {
				sprite.Draw2D(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].TextureImage, new Point(0, 0), 0, new Point(xOffset, yOffset), Color.White);
				return;
			}
			if(genTexture) {
				genMipTexture();
			}
			// MipTexture is null once genMipTexture has rejected the level, and then this frame
			// draws nothing.
			if(MipTexture == null) return;
			sprite.Draw2D(MipTexture, new Point(0, 0), 0, new Point(xOffset, yOffset), Color.White);
		}

		/// <summary>
		/// Copies one mip level of the selected texture into MipTexture, a one-level texture, so
		/// that Draw2D can show that level on its own.
		/// </summary>
		private void genMipTexture() {
			// The field is cleared with the old copy, so that a level this texture lacks leaves
			// nothing for the caller to draw.
			if(MipTexture != null) {
				MipTexture.Dispose();
				MipTexture = null;
			}

			//execute the rest as normal
			if(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].MipMaps == 0 || mipMapSlider.Value >= txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].MipMaps) {
				mipMapSlider.Maximum = 1;
				mipMapSlider.Value = 0;
				return;
			}
			// The level size is the base size halved once per level, at least 1: a 256x256 texture
			// gives 64x64 at level 2 and 32x32 at level 3.
			width = Math.Max(1, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Width >> mipMapSlider.Value);
			height = Math.Max(1, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].Height >> mipMapSlider.Value);
			
			//create the temporary texture.
			MipTexture = new Texture(renderer.Device, width, height, 1, 0, Format.A8R8G8B8, Pool.Managed);

			// The source follows the same test as renderer_OnRender, so the copy matches the view
			// being drawn: alphaTexture in the alpha view, the colour image otherwise.
			if(displayMode == renderMode.Alpha && txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].UsingAlpha) {
				//from surface (Destination texture, source texture, filter, colour-key
				SurfaceLoader.FromSurface(MipTexture.GetSurfaceLevel(0), alphaTexture.GetSurfaceLevel(mipMapSlider.Value), Filter.None, 0);
			} else {
				// Filter.None copies pixels as they are. The source level and the new texture have
				// the same size, so nothing is scaled.
				SurfaceLoader.FromSurface(MipTexture.GetSurfaceLevel(0), txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].TextureImage.GetSurfaceLevel(mipMapSlider.Value), Filter.None, 0);
			}
		}

		/// <summary>
		/// Mirrors renderNormal, except that level 0 draws alphaTexture; renderer_OnRender calls it
		/// only when the selected texture uses alpha.
		/// </summary>
		private void renderAlpha() {
			if(mipMapSlider.Value == 0) {
				sprite.Draw2D(alphaTexture, new Point(0, 0), 0, new Point(xOffset, yOffset), Color.White);
				return;
			}
			if(genTexture) {
				genMipTexture();
			}
			if(MipTexture == null) return;
			sprite.Draw2D(MipTexture, new Point(0, 0), 0, new Point(xOffset, yOffset), Color.White);
		}

		/// <summary>
		/// Draws one frame per idle pass; it is subscribed only when initializeGraphics succeeded.
		/// </summary>
		private void Application_Idle(Object sender, EventArgs e) {
			renderer.render();
		}

		//File Handling Functions

		//******************************************************************************
		//these functions load the input file and get process it in the correct format.
		//******************************************************************************

		private void processArgs(string[] args) {
			// Paths that do not exist, or for which isOpen returns true, are skipped without a
			// message; each other path goes to openFileCheck in argument order.
			for(int i = 0; i<args.Length; i++) {
				if(File.Exists(args[i]) && !isOpen(args[i], true)) {
					openFileCheck(args[i]);
				}
			}
		}

		//***********
		//Functions that handle the loading, reading and default creation of files if they can not be found.

		private void checkFolders() {
			// Each folder under the start-up path is created only when it is missing, so running
			// this on every start leaves existing folders and their contents untouched.
			if(!Directory.Exists(Application.StartupPath + "\\base\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\base\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\config\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\config\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\temp\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\temp\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\downloads\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\downloads\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\gui\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\gui\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\help\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\help\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\language\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\language\\");
			}
			// language\icons\ is checked after language\, although CreateDirectory would also
			// create the missing parent.
			if(!Directory.Exists(Application.StartupPath + "\\language\\icons\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\language\\icons\\");
			}
			if(!Directory.Exists(Application.StartupPath + "\\templates\\")) {
				Directory.CreateDirectory(Application.StartupPath + "\\templates\\");
			}
		}

		private void checkFiles() {
			// A default settings file is written only when none exists, so an existing one is
			// never overwritten; checkFolders must already have created the config folder.
			if(!File.Exists(Application.StartupPath + "\\config\\G-TXD.gsys")) {
				// The file is written as UTF-16 through Encoding.Unicode, and append is false, so
				// a new file is created from scratch.
				StreamWriter sw = new StreamWriter(Application.StartupPath + "\\config\\G-TXD.gsys", false, Encoding.Unicode);
				sw.Write("//G-TXD Settings file  -- www.toolsite.example -- Author\r\n\r\n");
				// One key=value pair per line with CRLF endings. These defaults give ten recent
				// slots set to none, a 870x640 window at left 40 and top 109, a splitter at 342
				// and the english.lng language file, which the constructor reads back at once.
				sw.Write("style=3\r\ncontinue=true\r\nlastExtractPath=\r\nlastAddPath=\r\nlastOpenPath=\r\nlastNewPath=\r\nlastDFFAdd=\r\nlastSearch=\r\nconfirmDelete=true\r\ngridLines=false\r\nlanguage=english.lng\r\nfirstRun=true\r\nextraInfo=true\r\nalphaEnds=_a,a,_alpha,alpha,-a,-alpha,_m\r\nlastFormat=0\r\nmipLevels=1\r\nfileType=false\r\nimageEditor=\r\nrecent=0\r\nrecent1=none\r\nrecent2=none\r\nrecent3=none\r\nrecent4=none\r\nrecent5=none\r\nrecent6=none\r\nrecent7=none\r\nrecent8=none\r\nrecent9=none\r\nrecent10=none\r\nleft=40\r\ntop=109\r\nheight=640\r\nwidth=870\r\nsplitterDistance=342\r\ninvertMouse=true\r\n");
				sw.Close();
			}
		}
	}
}
