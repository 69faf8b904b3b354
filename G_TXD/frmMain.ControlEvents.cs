/*
 * Event handlers of the main form turn menu, toolbar, status-bar, drag-and-drop, mouse and
 * property-control events into the form's archive operations. Most handlers work on
 * txdArchives[archivesTabControl.SelectedIndex], so the selected tab index also serves as the
 * index into the archive array. Handlers that edit textures first check ArchivesOpen() and
 * filesSelected(), then write to the texture objects, set ChangesMade and refresh the list.
 * Property handlers return early while updatingProperties is set, so filling the controls in code
 * does not write values back into textures. A folder scan also tallies distinct texture format
 * combinations into text files.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.IO;
using TXD;
using DFF;
using CommonTools;
using G_TXD.Dialogs;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;
using D3D = Microsoft.DirectX.Direct3D;
using DXG = Microsoft.DirectX.Direct3D;

namespace G_TXD
{
	public partial class frmMain : System.Windows.Forms.Form
	{
		#region Menu Item Select Something

		/// <summary>
		/// Marks every item in the list view of the current tab as selected, and does nothing when
		/// no archive is open.
		/// </summary>
		private void selectAllToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			for(int i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count ; i++)
			{
				txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = true;
			}
		}
		private void selectNoneToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			for(int i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count ; i++)
			{
				txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = false;
			}
		}
		/// <summary>
		/// Flips each item's selection, so with A selected and B not, A ends unselected and B
		/// selected.
		/// </summary>
		private void invertSelectionToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			for(int i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count ; i++)
			{
				if(!txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected)
				{
					txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = true;
				}
				else
				{
					txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[i].Selected = false;
				}
			}
		}

		#endregion

		#region Menu Item Edit Something

		private void textureToolStripMenuItem7_Click(object sender, System.EventArgs e)
		{
			editTextures();
		}
		private void alphaToolStripMenuItem7_Click(object sender, System.EventArgs e)
		{
			editAlphas();
		}

		#endregion

		#region Menu Item File Commands

		private void saveToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			saveArchive();
		}
		private void saveAsToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			saveAs();
		}
		private void saveAllToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			saveAll();
		}
		private void closeToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			closeArchive(archivesTabControl.SelectedIndex);
		}
		/// <summary>
		/// Closes archives one at a time, always at index 0, until none are left.
		/// </summary>
		private void closeAllToolStripMenuItem1_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			// The loop ends only if each closeArchive(0) call removes an entry from txdArchives.
			while(txdArchives.Length > 0)
			{
			closeArchive(0);
			}
		}

		#endregion

		#region Tool Strip Buttons

		private void toolStripSave_Click(object sender, System.EventArgs e)
		{
			saveArchive();
		}
		private void toolStripClose_Click(object sender, System.EventArgs e)
		{
			closeArchive(archivesTabControl.SelectedIndex);
		}

		private void toolStripAddButton_Click(object sender, System.EventArgs e)
		{
			addTextures();
		}
		private void toolStripExtractButton_Click(object sender, System.EventArgs e)
		{
			extractTextures();
		}
		private void toolStripQuickExtractButton_Click(object sender, System.EventArgs e)
		{
			quickExtractTextures();
		}
		private void toolStripExtractAllButton_Click(object sender, System.EventArgs e)
		{
			extractAll();
		}
		private void toolStripMipGen_Click(object sender, System.EventArgs e)
		{
			genMipMaps();
		}
		private void toolStripReplaceButton_Click(object sender, System.EventArgs e)
		{
			replaceTextures();
		}
		private void toolStripDeleteButton_Click(object sender, System.EventArgs e)
		{
			deleteTextures();
		}
			
		private void toolStripSearchButton_Click(object sender, System.EventArgs e)
		{
			search();
		}

		private void toolStrip3StepButton_Click(object sender, System.EventArgs e)
		{
		}
		private void toolStripTXDBuilderButton_Click(object sender, System.EventArgs e)
		{
			importSteveList();
		}

		private void toolStripDFFButton_Click(object sender, System.EventArgs e)
		{
			dffChecker();
		}

		#endregion

		#region Listing, Switching

		/// <summary>
		/// Makes the first selected list item the current texture. When nothing is selected,
		/// SelectedIndices[0] throws ArgumentOutOfRangeException, which is caught. In that case
		/// selectedTexture keeps its previous value and the properties panel is not refreshed.
		/// </summary>
		public void listingClick(object sender, System.EventArgs  e)
		{
			try
			{
				selectedTexture = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedIndices[0];
				updateProperties();
			}
			catch(System.ArgumentOutOfRangeException)
			{
				return;
			}
		}
		public void columnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
		}
		protected void removePage(object sender, EventArgs e)
		{
			closeArchive(archivesTabControl.SelectedIndex);
		}
		/// <summary>
		/// When a tab is selected, its first selected item becomes selectedTexture. If the new tab
		/// has nothing selected, the exception is swallowed and selectedTexture keeps its earlier
		/// value. Both property panels are refreshed in every case, including when SelectedIndex is
		/// -1.
		/// </summary>
		private void archivesTabControl_SelectionChanged(Crownwood.DotNetMagic.Controls.TabControl sender, Crownwood.DotNetMagic.Controls.TabPage oldPage, Crownwood.DotNetMagic.Controls.TabPage newPage)
		{
			try
			{
				if(archivesTabControl.SelectedIndex != -1)
				{
					selectedTexture = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedIndices[0];

				}
			}
			catch(System.ArgumentOutOfRangeException)
			{
			}
			updateArchiveProperties();
			updateProperties();
		}

		#endregion


		#region File Drag and Drop


		/// <summary>
		/// Accepts only file-list drags. For anything else Effect stays at its default, so the drop
		/// is refused.
		/// </summary>
		public void fileDragEnter(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Check that it is allowed - i.e. is it a file?
			if(e.Data.GetDataPresent(DataFormats.FileDrop, false) == true)
				e.Effect = DragDropEffects.All; // ok
		}

		/// <summary>
		/// Runs through every dropped file. Each .txd is opened and each .txt is added as a builder
		/// list, so dropping three .txd files opens three archives. Image files only raise a flag,
		/// and the add-texture dialog opens at most once after the loop.
		/// </summary>
		public void fileDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			// Drag and drop, for now txd archives, txt builder lists and jpg/bmp/tga/dds/png images
			bool textureFound = false;
			// The cast assumes the FileDrop data is a string array, which is what the drag-enter
			// check admitted.
			string[] fileList = (string[]) e.Data.GetData(DataFormats.FileDrop);
			string[] files = (string[]) fileList.Clone();
			for(int i = 0 ; i < fileList.Length ; i++)
			{
				// The path is lowercased in place, so the extension checks are case-insensitive;
				// the files themselves are opened by their own paths (files holds them).
				fileList[i] = fileList[i].ToLower();
				if(fileList[i].EndsWith(".txd"))
				{
					this.openFileCheck(files[i]);
				}
				else if(fileList[i].EndsWith(".txt"))
				{
					addTXDBuilderList(files[i]);
				}
					// If not a txd and there was no texture earlier
					// If the file is a supported image format, then flag it up.
				else if(!textureFound)
				{
					// One supported image is enough to open the dialog, and it opens once per
					// drop. It is given every dropped file, including .txd, .txt and unsupported
					// entries.
					if(fileList[i].EndsWith(".jpg") || fileList[i].EndsWith(".bmp") || fileList[i].EndsWith(".tga") || fileList[i].EndsWith(".dds") || fileList[i].EndsWith(".png"))
					{
						textureFound = true;
					}
				}
					// Otherwise an unsupported file type was added.
			}
			// Open the dialog if a valid file type was found and an archive is open to add to.
			if(textureFound && ArchivesOpen())
			{
				// The textures go into the archive on the tab that is selected when this line
				// runs.
				AddTextureWindow addDialog = new AddTextureWindow(this, files);
				addDialog.ShowDialog();
				this.Focus();
				// Indicator 1 is the only value that adds textures. Any other value leaves the
				// archive unchanged and posts a status message.
				if(addDialog.Indicator == 1)
				{
					// addTextures reports success as a bool. On success the archive's
					// DebugMessages go to the status bar; on failure they are shown in a message
					// box.
					if(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.addTextures(addDialog.Textures))
					{
						this.SBMain.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.DebugMessages + " " + language.getValue("0170");
					}
					else
					{
						this.SBMain.Text = language.getValue("0184");
						MessageBox.Show(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.DebugMessages, "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Information);
					}
					// The list is rebuilt from the archive, then its last item is selected,
					// guarded so an empty list is left alone.
					txdArchives[archivesTabControl.SelectedIndex].populateList();
					if(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count != 0)
					{
						txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count - 1].Selected = true;
					}
					// ChangesMade is set whether or not addTextures succeeded.
					txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
				}
				else
				{
					this.SBMain.Text = language.getValue("0169");
				}
				// The texture count is refreshed in both branches. The dialog is disposed
				// explicitly because ShowDialog does not dispose a modal form when it closes.
				this.SBCount.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length.ToString() + " " + language.getValue("0024");
				addDialog.Dispose();
			}
		}

		#endregion





		#region SB click events

		/// <summary>
		/// Each game button passes its own fixed index to setGameType: 0 here, 1 and 2 in the next
		/// two handlers.
		/// </summary>
		private void SBGameGTA3_Click(object sender, System.EventArgs e)
		{
			setGameType(0);
		}
		private void SBGameVice_Click(object sender, System.EventArgs e)
		{
			setGameType(1);
		}
		private void SBGameSA_Click(object sender, System.EventArgs e)
		{
			setGameType(2);
		}
		/// <summary>
		/// Mixture mode needs no open archive. The status-bar display icon is set to match the
		/// chosen mode.
		/// </summary>
		private void SBDisplayMixture_Click(object sender, System.EventArgs e)
		{
			displayMode = 0;
			this.SBDisplay.Image = this.SBDisplayMixture.Image;
		}
		private void SBDisplayAlpha_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}

			// Alpha mode is set, and generateAlpha run, only after both the archive check and the
			// selection check pass.
			displayMode = renderMode.Alpha;
			this.generateAlpha();
			this.SBDisplay.Image = this.SBDisplayAlpha.Image;
		}

		#endregion

		#region render control And Related

        private void mipMapSlider_Scroll(object sender, System.EventArgs e)
        {
			if(!ArchivesOpen())
			{
				return;
			}
			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
        
			// genTexture flags that the displayed texture must be rebuilt for the new slider
			// level.
			genTexture = true;
			// width is reused to hold the highest mip level index. For example, a texture with 5
			// mipmaps gives 4, and the label reads "Level 2/4" at slider value 2.
			this.width = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].MipMaps - 1;
			this.mipmapLabel.Text = "MipMap Display - Level " + this.mipMapSlider.Value + "/" + this.width.ToString();
        }

		private void wrapDropListU_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Since this gets spuriously called while updating the properties, ignore it when that is happening.
			if(updatingProperties)
			{
				return;
			}
			// Make sure a file is open and selected.
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
			// The new wrap mode applies to every selected texture, not just selectedTexture.
			int i = 0;

			// SelectedIndexes is rebuilt from the current list selection before the wrap value is
			// written to each selected texture.
			txdArchives[archivesTabControl.SelectedIndex].makeSelectionList();
			for(i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length ; i++)
			{
				// The dropdown index is stored directly as the byte wrap value, so index 2 is
				// written as 2.
				txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureWrapU = (byte)wrapDropListU.SelectedIndex;
			}
			txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
			// reselectItems runs after the texture fields are written, restoring the list
			// selection.
			txdArchives[archivesTabControl.SelectedIndex].reselectItems();
		}

		private void wrapDropListV_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Since this gets spuriously called while updating the properties, ignore it when that is happening.
			if(updatingProperties)
			{
				return;
			}
			// Make sure a file is open and selected.
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
			int i = 0;

			// Same flow as the U handler: rebuild the selection list, write TextureWrapV to each
			// selected texture, flag changes, then reselect.
			txdArchives[archivesTabControl.SelectedIndex].makeSelectionList();
			for(i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length ; i++)
			{
				txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureWrapV = (byte)wrapDropListV.SelectedIndex;
			}
			txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
			txdArchives[archivesTabControl.SelectedIndex].reselectItems();
		}

		#endregion

		#region alpha Used Checkbox

		/// <summary>
		/// Applies the checkbox state to every selected texture. After each texture is changed,
		/// checkRasterFormat runs for it and its list row is repainted.
		/// </summary>
		private void alphaUsedCheckbox_CheckedChanged(object sender, System.EventArgs e)
		{
			// Since this gets spuriously called while updating the properties, ignore it when that is happening.
			if(updatingProperties)
			{
				return;
			}
			// Make sure a file is open and selected.
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
			int i = 0;
			txdArchives[archivesTabControl.SelectedIndex].makeSelectionList();
			if(alphaUsedCheckbox.Checked)
			{
				for(i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length ; i++)
				{
					// When checked, SA archives get the Direct3D Dxt3 format value in AlphaUsed
					// and other game types get 1. When unchecked, every texture gets 0.
					if(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType == (int)GameTypeEnum.SA)
					{
						txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaUsed = (int)Format.Dxt3;
					}
					else
					{
						txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaUsed = 1;
					}
					txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].UsingAlpha = true;
					txdArchives[archivesTabControl.SelectedIndex].TextureArchive.checkRasterFormat(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
					txdArchives[archivesTabControl.SelectedIndex].repaintItem(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
				}
			}
			else
			{
				for(i = 0 ; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length ; i++)
				{
					txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaUsed = 0;
					txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].UsingAlpha = false;
					txdArchives[archivesTabControl.SelectedIndex].TextureArchive.checkRasterFormat(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
					txdArchives[archivesTabControl.SelectedIndex].repaintItem(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
				}
			}
			txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
			txdArchives[archivesTabControl.SelectedIndex].reselectItems();
		}

		#endregion



		#region Text Change

		/// <summary>
		/// countNameLengths runs before any of the checks, so the length display stays current even
		/// while updatingProperties is set or nothing is selected.
		/// </summary>
		private void textureNameTextBox_TextChanged(object sender, System.EventArgs e)
		{
			countNameLengths();
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
			
			// Guards against a texture array that is missing, or one shorter than selectedTexture.
			if(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures == null || selectedTexture >= txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length)
			{
				return;
			}
			if(updatingProperties)
			{
				return;
			}
			// Only the single selectedTexture is renamed, and its list item text is updated to
			// match. The wrap and alpha handlers, by contrast, apply to the whole selection.
			txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].TextureName = textureNameTextBox.Text;
			txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[selectedTexture].Text = textureNameTextBox.Text;
			txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
			return;
		}
		/// <summary>
		/// Same guards as the texture-name handler, but only the texture's AlphaName changes; the
		/// list item text is left alone.
		/// </summary>
		private void alphaNameTextBox_TextChanged(object sender, System.EventArgs e)
		{
			countNameLengths();
			if(!ArchivesOpen())
			{
				return;
			}

			// Make sure a file is open and selected.
			if(!filesSelected())
			{
				return;
			}
			if(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures == null || selectedTexture >= txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length)
			{
				return;
			}
			if(updatingProperties)
			{
				return;
			}
			txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].AlphaName = alphaNameTextBox.Text;
			txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
			return;
		}

		#endregion



		private void archiveContextMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// So menu items are correctly enabled/disabled when it is opened
			generateMenu();
		}
		private void commandsToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			// So menu items are correctly enabled/disabled
			generateMenu();
		}

		#region render viewport commands
		/// <summary>
		/// A left press resets both offsets to 10. Any button starts move mode from the press
		/// point.
		/// </summary>
		private void renderBox_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(e.Button == MouseButtons.Left)
			{
				this.xOffset = 10;
				this.yOffset = 10;
			}
			this.Cursor = Cursors.SizeAll;
			moveMode = true;
			mouseStart = e.Location;
		}

		private void renderBox_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			moveMode = false;
			// The release point is stored in mouseFinish.
			mouseFinish = e.Location;
			this.Cursor = Cursors.Default;
		}

		/// <summary>
		/// Each move event adds the whole displacement from the press point, not from the previous
		/// event. Integer division truncates: starting at X=100 and moving to X=40 adds 60/6=10 to
		/// xOffset on every event, and movements under 6 pixels add nothing.
		/// </summary>
		private void renderBox_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(moveMode)
			{
				if(this.invertMouseToolStripMenuItem.Checked)
				{
					// In inverted mode the displacement is divided by 9 and subtracted. The same
					// 60-pixel move takes 6 from xOffset.
					xOffset -= (mouseStart.X - e.X)/9;
					yOffset -= (mouseStart.Y - e.Y)/9;
				}
				else
				{
					xOffset += (mouseStart.X - e.X)/6;
					yOffset += (mouseStart.Y - e.Y)/6;
				}
			}
		}
		/// <summary>
		/// Uses the event's Delta to step between tabs: a negative value moves left and a positive
		/// one moves right. Nothing happens with a single archive or when already at the matching
		/// end.
		/// </summary>
		public void archivesMouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			if(txdArchives.Length == 1)
			{
				return;
			}
			if(archivesTabControl.SelectedIndex == 0 && e.Delta < 0)
			{
					return;
			}
			if(archivesTabControl.SelectedIndex == (txdArchives.Length - 1) && e.Delta > 0)
			{
				return;
			}
			if(e.Delta < 0)
			{
				archivesTabControl.SelectedIndex--;
			}
			else
			{
				archivesTabControl.SelectedIndex++;
			}
		}
		#endregion




		/// <summary>
		/// Returns the form's own array object, so a caller that changes an element changes the
		/// form's archive.
		/// </summary>
		public Archive[] TextureArchives
		{
			get
			{
				return txdArchives;
			}
		}
		/// <summary>
		/// Reading this gives the selected tab's index, which matches its position in
		/// TextureArchives; setting it switches the visible tab.
		/// </summary>
		public int SelectedArchive
		{
			get
			{
				return archivesTabControl.SelectedIndex;
			}
			set
			{
				archivesTabControl.SelectedIndex = value;
			}
		}

		private void deleteRecentFilesToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			// "none" marks an empty recent slot (see openRecent).
			for(int i = 1 ; i < 11 ; i++)
			{
				settings.setValue("recent" + i, "none");
			}
			populateRecentFileListing();
		}

		/// <summary>
		/// Opens each .txd file in a fixed folder with the renderer's device and builds a key from
		/// AlphaUsed, RasterFormat and FilterFlags for each texture. Keys are grouped by
		/// DXTCNumber: 8 or 1 goes to dxt1, 9 or 3 goes to dxt3, and anything else goes to unc. The
		/// first time a key appears in its group, it is logged to files.txt with the file path.
		/// Each group's keys are then written to its own results file.
		/// </summary>
		private void gatherDataToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			DirectoryInfo di = new DirectoryInfo("C:\\Documents and Settings\\jdoe\\Desktop\\SA TXD");
			TXDArchive txd;
			string[] dxt1 = new string[1];
			string[] dxt3 = new string[1];
			string[] unc = new string[1];
			int i = 0;

			// files.txt is created before the scan, so it exists even when the folder is missing.
			StreamWriter sw = new StreamWriter(Application.StartupPath + "\\files.txt");
			// Each group starts with a "--Start" entry, which becomes the first line of its
			// results file.
			dxt1[0] = "--Start";
			dxt3[0] = "--Start";
			unc[0] = "--Start";
			string post = "";
			try
			{
				foreach(FileInfo file in di.GetFiles("*.txd"))
				{
					SBMain.Text = file.FullName;
					SB.Refresh();
					txd = new TXDArchive(file.FullName);
					txd.loadFile(this.renderer.Device, 0);
					if(txd.Textures != null)
					{
						if(txd.Textures.Length != 0)
						{
							for(i = 0 ; i < txd.Textures.Length ; i++)
							{
								post = txd.Textures[i].AlphaUsed.ToString() + ", " + txd.Textures[i].RasterFormat.ToString() + ", " + txd.Textures[i].FilterFlags.ToString();
								if(txd.Textures[i].DXTCNumber == 8 || txd.Textures[i].DXTCNumber == 1)
								{
									if(!onArray(dxt1, post))
									{
										dxt1 = incStas(dxt1);
										dxt1[dxt1.Length - 1] = post;
										sw.Write(file.FullName + ", " + post + "\r\n");
									}
								}
								else if(txd.Textures[i].DXTCNumber == 9 || txd.Textures[i].DXTCNumber == 3)
								{
									if(!onArray(dxt3, post))
									{
										dxt3 = incStas(dxt3);
										dxt3[dxt3.Length - 1] = post;
										sw.Write(file.FullName + ", " + post + "\r\n");
									}
								}
								else
								{
									if(!onArray(unc, post))
									{
										unc = incStas(unc);
										unc[unc.Length - 1] = post;
										sw.Write(file.FullName + ", " + post + "\r\n");
									}
								}
							}
						}
					}
					txd.Dispose();
				}
			}
			catch(DirectoryNotFoundException)
			{
				SBMain.Text = language.getValue("0101");
				return;
			}
			finally
			{
				sw.Close();
			}
			sw = new StreamWriter(Application.StartupPath + "\\dxt1_results.txt");
			for(i = 0 ; i < dxt1.Length ; i++)
			{
				// Skips empty array slots when writing each results file.
				if(dxt1[i] != null)
				{
					sw.Write(dxt1[i] + "\r\n");
				}
			}
			sw.Close();

			sw = new StreamWriter(Application.StartupPath + "\\dxt3_results.txt");
			for(i = 0 ; i < dxt3.Length ; i++)
			{
				if(dxt3[i] != null)
				{
					sw.Write(dxt3[i] + "\r\n");
				}
			}
			sw.Close();

			sw = new StreamWriter(Application.StartupPath + "\\uc_results.txt");
			for(i = 0 ; i < unc.Length ; i++)
			{
				if(unc[i] != null)
				{
					sw.Write(unc[i] + "\r\n");
				}
			}
			sw.Close();
			SBMain.Text = "Done";
		}
		/// <summary>
		/// Linear search using string value equality; it returns true on the first match.
		/// </summary>
		private bool onArray(string[] array, string check)
		{
			for(int i = 0 ; i < array.Length ; i++)
			{
				if(array[i] == check)
				{
					return true;
				}
			}
			return false;
		}
		/// <summary>
		/// Returns a copy one slot longer with the new last slot left null, for the caller to fill.
		/// Each call copies the whole array, for example 3 entries into a new array of 4.
		/// </summary>
		private string[] incStas(string[] originalArray)
		{
			string[] result = new string[originalArray.Length + 1];
			for(int i = 0 ; i < originalArray.Length ; i++)
			{
				result[i] = originalArray[i];
			}
			return result;
		}

		/// <summary>
		/// Opens DebugControl modally, passing this form, only when an archive is open, and
		/// disposes it after it closes.
		/// </summary>
		private void advancedFuckAboutToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
			if(!ArchivesOpen())
			{
				return;
			}
			DebugControl dc = new DebugControl(this);
			dc.ShowDialog();
			dc.Dispose();
		}

		private void flipTextureToolStripMenuItem_Click(object sender, System.EventArgs e)
		{
		}

		/// <summary>
		/// The designer components are disposed only when disposing is true and the container
		/// exists. The base form is always disposed.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if(disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
	}
}
