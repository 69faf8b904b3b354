/*
 * Moves texture images and their alpha channels out of the archive on the active tab, either to
 * disk in a chosen image format or through an external editor and back, and also inverts colours
 * or alphas in place and keeps the recent-files list. Every handler works on
 * txdArchives[archivesTabControl.SelectedIndex], the list view selection and the shared
 * selectedTexture index. Paths that handle many items set selectedTexture and select each list
 * item before calling generateAlpha, then save alphaTexture. Output folders come from a folder
 * browser or save dialog, or from the stored lastExtractPath and lastFormat settings for the quick
 * variants, and several of these paths write the chosen folder back to lastExtractPath. Recent
 * files live in settings recent1 to recent10, which addRecent shifts and populateRecentFileListing
 * copies into the menu.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;

using TXD;
using DFF;

using CommonTools;

namespace G_TXD
{
    public partial class frmMain : Form
    {
        #region Public Functions
        /// <summary>
        /// Lets the user edit the alpha of each selected texture in the program named by the
        /// imageEditor setting, then rebuilds each texture from the edited files. For each texture
        /// it writes the alpha and the colour image to numbered BMP files under temp, starts the
        /// editor on the alpha file, and waits on a modal OK/Cancel box. OK replaces the texture
        /// with one built from both files; Cancel leaves that texture as it was.
        /// </summary>
        public void editAlphas()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            // With no editor configured the user is warned and asked to choose one; if the setting
            // is still empty after setImageEditor, nothing is changed.
            if (settings.getValue("imageEditor") == "")
            {
                System.Windows.Forms.MessageBox.Show(language.getValue("0205"), "G-TXD",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);

                setImageEditor();

                if (settings.getValue("imageEditor") == "")
                {
                    return;
                }
            }

            bool errored = false;

            // The selection is recorded into SelectedIndexes and then cleared. Each texture is then
            // reselected one at a time inside the loop, so generateAlpha and the saves below act
            // on one texture per pass.
            txdArchives[archivesTabControl.SelectedIndex].makeSelectionList();
            txdArchives[archivesTabControl.SelectedIndex].unselectAll();

            // Declared outside the loop, so a DXTCNumber not listed in the switch keeps the value
            // from an earlier pass, or 0 on the first pass.
            int dxtType = 0;
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length; i++)
            {
                try
                {
                    // Earlier passes are not unselected here. selectedTexture is set to this entry
                    // before generateAlpha, which takes no arguments, and its output is then saved
                    // from alphaTexture.
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].Selected = true;
                    selectedTexture = txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i];

                    generateAlpha();
                    // File names carry the loop index, so the third selected texture uses
                    // edit_temp_2.bmp for its alpha and t_edit_temp_2.bmp for its colour image,
                    // and passes do not overwrite each other's files.
                    TextureLoader.Save(Application.StartupPath + "\\temp\\edit_temp_" + i + ".bmp", ImageFileFormat.Bmp, alphaTexture);
                    TextureLoader.Save(Application.StartupPath + "\\temp\\t_edit_temp_" + i + ".bmp", ImageFileFormat.Bmp, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                        txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage);

                    // Process.Start returns without waiting for the editor to close, so the
                    // message box below is what holds the loop until the user says the edit is
                    // done. If the editor path cannot be started, Process.Start throws the
                    // Win32Exception handled below.
                    Process.Start(settings.getValue("imageEditor"), Path.Combine(Application.StartupPath, "temp", "edit_temp_" + i + ".bmp"));

                    DialogResult result = System.Windows.Forms.MessageBox.Show(language.getValue("0195") + "\r\n" + language.getValue("0203"), "G-TXD - " + language.getValue("0204"),
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question);

                    if (result != DialogResult.Cancel)
                    {
                        // Maps the stored DXTCNumber to the type passed to AddingTexture: 0 stays
                        // 0, 1 and 8 become 1, and 3 and 9 become 3. For example, a texture with
                        // DXTCNumber 9 is rebuilt with dxtType 3.
                        switch (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].DXTCNumber)
                        {
                            case 0:
                                dxtType = 0;
                                break;
                            case 1:
                                dxtType = 1;
                                break;
                            case 3:
                                dxtType = 3;
                                break;
                            case 8:
                                dxtType = 1;
                                break;
                            case 9:
                                dxtType = 3;
                                break;
                        }

                        // The replacement keeps the texture's existing name and alpha name. It
                        // takes its colour from the t_edit_temp file, which the editor was not
                        // given, and its alpha from the edited edit_temp file, and it is written
                        // back at the same archive index.
                        TXD.AddingTexture texture = new TXD.AddingTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureName, Application.StartupPath + "\\temp\\t_edit_temp_" + i + ".bmp", txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaName, Application.StartupPath + "\\temp\\edit_temp_" + i + ".bmp", dxtType, true);

                        txdArchives[archivesTabControl.SelectedIndex].TextureArchive.replaceTexture(texture, txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
                    }
                }
                catch (System.ComponentModel.Win32Exception)
                {
                    // Only a failure to start the editor is caught. It stops the whole loop, so
                    // textures after this one are not offered for editing, while textures already
                    // replaced stay replaced.
                    System.Windows.Forms.MessageBox.Show(language.getValue("0274") + "\r\n" +
                        language.getValue("0275"), language.getValue("0099"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                    errored = true;

                    break;
                }
            }

            // ChangesMade and the done message are set only when the loop ran to the end; a break
            // leaves the 0276 status instead.
            if (!errored)
            {
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                SBMain.Text = language.getValue("0206");
                return;
            }

            SBMain.Text = language.getValue("0276");
        }

        /// <summary>
        /// Inverts the colour of every pixel of the texture at selectedTexture in the active
        /// archive and marks the archive changed. It acts on that one index even when several items
        /// are selected, working through a 32-bit ARGB copy so each pixel can be read as one int.
        /// </summary>
        public void invertTextures()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            // tempTexture is shared with invertAlphas. The previous one is disposed before a new
            // one is made, so each call holds only one such texture.
            if (tempTexture != null)
            {
                tempTexture.Dispose();
            }

            // A8R8G8B8 with a single level gives one 32-bit ARGB int per pixel, which is what the
            // int lock below and Color.FromArgb work with.
            tempTexture = new Texture(renderer.Device, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width,
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);

            // Copies level 0 of the stored image into the ARGB texture with no filtering,
            // converting from the stored image's format.
            SurfaceLoader.FromSurface(tempTexture.GetSurfaceLevel(
                0),
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].TextureImage.GetSurfaceLevel(
                0), Filter.None, 0);

            // The rank array shapes the locked data as [Width, Height], so the first index is the
            // column and the second is the row.
            alphaImageData = (int[,])tempTexture.LockRectangle(typeof(int), 0,
                    LockFlags.None, new int[2] {txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width,
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height});

            // This is the same array, not a copy, so each pixel is overwritten in place right
            // after it is read.
            newImageData = alphaImageData;

            // Despite the names, alphaX runs over rows up to Height and alphaY runs over columns
            // up to Width, matching the [column, row] array. For a 64 by 32 texture, the last
            // pixel handled is [63, 31].
            for (alphaX = 0; alphaX < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height; alphaX++)
            {
                for (alphaY = 0; alphaY < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width; alphaY++)
                {
                    alphaAlphaColor = Color.FromArgb(alphaImageData[alphaY, alphaX]);
                    alphaAlphaColor = commonTools.InvertColor(alphaAlphaColor);

                    newImageData[alphaY, alphaX] = alphaAlphaColor.ToArgb();
                }
            }

            // The lock is released before the temp surface is used as the source of the copy back.
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            tempTexture.UnlockRectangle(0);

            // Copies the inverted pixels back into level 0 of the stored image, replacing its
            // contents; the call targets level 0 only.
            SurfaceLoader.FromSurface(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].TextureImage.GetSurfaceLevel(
                0),
                tempTexture.GetSurfaceLevel(
                0), Filter.None, 0);
        }

        /// <summary>
        /// Follows the same steps as invertTextures on the texture at selectedTexture, but each
        /// pixel goes through commonTools.InvertAlphaColor instead of InvertColor.
        /// </summary>
        public void invertAlphas()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            // Replaces the tempTexture shared with invertTextures, disposing the old one first.
            if (tempTexture != null)
            {
                tempTexture.Dispose();
            }

            tempTexture = new Texture(renderer.Device, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width,
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);

            SurfaceLoader.FromSurface(tempTexture.GetSurfaceLevel(
                0),
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].TextureImage.GetSurfaceLevel(
                0), Filter.None, 0);

            // Locked as [Width, Height] like in invertTextures, so indexes are [column, row] and
            // the loops below use alphaY for columns.
            alphaImageData = (int[,])tempTexture.LockRectangle(typeof(int), 0,
                    LockFlags.None, new int[2] {txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width,
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height});

            // Same array as alphaImageData, so pixels are replaced in place.
            newImageData = alphaImageData;

            for (alphaX = 0; alphaX < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Height; alphaX++)
            {
                for (alphaY = 0; alphaY < txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].Width; alphaY++)
                {
                    alphaAlphaColor = Color.FromArgb(alphaImageData[alphaY, alphaX]);
                    alphaAlphaColor = commonTools.InvertAlphaColor(alphaAlphaColor);

                    newImageData[alphaY, alphaX] = alphaAlphaColor.ToArgb();
                }
            }

            // The lock is released before the temp surface becomes the source of the copy back
            // into the stored image.
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            tempTexture.UnlockRectangle(0);

            SurfaceLoader.FromSurface(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].TextureImage.GetSurfaceLevel(
                0),
                tempTexture.GetSurfaceLevel(
                0), Filter.None, 0);
        }

        /// <summary>
        /// Saves the alpha of the selected textures without asking for a folder or format, using
        /// the lastExtractPath and lastFormat settings. Unlike extractBoth, it does not call
        /// filesSelected.
        /// </summary>
        public void quickExtractAlphas()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            // An empty or no-longer-existing stored folder triggers a prompt for a new one. Only a
            // chosen folder is stored; cancel returns before anything is written.
            if ((settings.getValue("lastExtractPath") == "") || (!Directory.Exists(settings.getValue("lastExtractPath"))))
            {
                System.Windows.Forms.MessageBox.Show(language.getValue("0095"),
                        "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Hand);

                DialogResult extractBrowser = folderBrowserDialog1.ShowDialog();
                if (extractBrowser != DialogResult.Cancel)
                {
                    settings.setValue("lastExtractPath", folderBrowserDialog1.SelectedPath);
                }
                else
                {
                    return;
                }
            }

            // Exactly one selected item goes to the single path, which saves the alpha of
            // selectedTexture. Any other count, including none, goes to the multiple path, which
            // writes nothing for an empty selection, and the 0185 status is shown in every case
            // that reaches here.
            if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count == 1)
            {
                quickExtractAlphasSingle();
            }
            else
            {
                quickExtractAlphasMultiple();
            }

            SBMain.Text = language.getValue("0185");
        }

        /// <summary>
        /// Counterpart of quickExtractAlphas for the colour images: the same folder check and
        /// prompt, then one or many textures written with extractTexture.
        /// </summary>
        public void quickExtractTextures()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if ((settings.getValue("lastExtractPath") == "") || (!Directory.Exists(settings.getValue("lastExtractPath"))))
            {
                System.Windows.Forms.MessageBox.Show(language.getValue("0095"),
                        "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Hand);

                DialogResult extractBrowser = folderBrowserDialog1.ShowDialog();
                if (extractBrowser != DialogResult.Cancel)
                {
                    settings.setValue("lastExtractPath", folderBrowserDialog1.SelectedPath);
                }
                else
                {
                    return;
                }
            }

            if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count == 1)
            {
                quickExtractTexturesSingle();
            }
            else
            {
                quickExtractTexturesMultiple();
            }

            SBMain.Text = language.getValue("0185");
        }

        /// <summary>
        /// Saves the alpha of the entry at selectedTexture to lastExtractPath in the lastFormat
        /// format, without checking UsingAlpha first.
        /// </summary>
        private void quickExtractAlphasSingle()
        {
            ImageFileFormat format = ImageFileFormat.Bmp;
            string extension = ".bmp";
            string directory = settings.getValue("lastExtractPath");

            // lastFormat picks the format: 0 is BMP, 1 is JPG, 2 is TGA, 3 is PNG and 4 is DDS.
            // Any other number keeps the BMP default, and a value that is not a number makes
            // Convert.ToInt32 throw.
            switch (Convert.ToInt32(settings.getValue("lastFormat")))
            {
                case 0:
                    format = ImageFileFormat.Bmp;
                    extension = ".bmp";
                    break;
                case 1:
                    format = ImageFileFormat.Jpg;
                    extension = ".jpg";
                    break;
                case 2:
                    format = ImageFileFormat.Tga;
                    extension = ".tga";
                    break;
                case 3:
                    format = ImageFileFormat.Png;
                    extension = ".png";
                    break;
                case 4:
                    format = ImageFileFormat.Dds;
                    extension = ".dds";
                    break;
            }

            generateAlpha();
            // Path.GetFileName drops any folder part of AlphaName, so the file is placed directly
            // in the stored directory. For example, directory C:\out, alpha name wheel_a and
            // lastFormat 3 give C:\out\wheel_a.png.
            TextureLoader.Save(directory + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].AlphaName) + extension, format, alphaTexture);
        }

        /// <summary>
        /// Saves the alpha of every selected entry whose UsingAlpha is set, in the lastFormat
        /// format, showing the progress bar in place of the status text while it runs.
        /// </summary>
        private void quickExtractAlphasMultiple()
        {
            ImageFileFormat format = ImageFileFormat.Bmp;
            string extension = ".bmp";
            string directory = settings.getValue("lastExtractPath");

            switch (Convert.ToInt32(settings.getValue("lastFormat")))
            {
                case 0:
                    format = ImageFileFormat.Bmp;
                    extension = ".bmp";
                    break;
                case 1:
                    format = ImageFileFormat.Jpg;
                    extension = ".jpg";
                    break;
                case 2:
                    format = ImageFileFormat.Tga;
                    extension = ".tga";
                    break;
                case 3:
                    format = ImageFileFormat.Png;
                    extension = ".png";
                    break;
                case 4:
                    format = ImageFileFormat.Dds;
                    extension = ".dds";
                    break;
            }

            SBMain.Visible = false;
            SBProgress.Visible = true;

            // Selected indexes are copied first, so the loop runs over a fixed list while its body
            // changes item selection and selectedTexture.
            int[] items = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];

            int i = 0;
            for (i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
            {
                items[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
            }

            for (i = 0; i < items.Length; i++)
            {
                // Value follows the loop index; this method does not set the bar's Maximum.
                SBProgress.Value = i;

                // Entries without UsingAlpha are skipped and produce no file.
                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[items[i]].UsingAlpha)
                {
                    // selectedTexture is pointed at this entry before generateAlpha, which takes
                    // no arguments, and alphaTexture is saved right after it.
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[items[i]].Selected = true;
                    selectedTexture = items[i];

                    generateAlpha();
                    TextureLoader.Save(directory + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                        items[i]].AlphaName) + extension, format, alphaTexture);
                }
            }

            // Swaps the progress bar back out for the status text.
            SBProgress.Visible = false;
            SBMain.Visible = true;
        }

        /// <summary>
        /// Writes the colour image at selectedTexture through the archive's extractTexture into
        /// lastExtractPath, named after TextureName, using the same 0 to 4 lastFormat mapping as
        /// the alpha variant.
        /// </summary>
        private void quickExtractTexturesSingle()
        {
            ImageFileFormat format = ImageFileFormat.Bmp;
            string extension = ".bmp";
            string directory = settings.getValue("lastExtractPath");

            switch (Convert.ToInt32(settings.getValue("lastFormat")))
            {
                case 0:
                    format = ImageFileFormat.Bmp;
                    extension = ".bmp";
                    break;
                case 1:
                    format = ImageFileFormat.Jpg;
                    extension = ".jpg";
                    break;
                case 2:
                    format = ImageFileFormat.Tga;
                    extension = ".tga";
                    break;
                case 3:
                    format = ImageFileFormat.Png;
                    extension = ".png";
                    break;
                case 4:
                    format = ImageFileFormat.Dds;
                    extension = ".dds";
                    break;
            }

            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(selectedTexture,
                directory + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].TextureName) + extension, format);
        }

        /// <summary>
        /// Writes the colour image of every selected item, naming each file after the item's list
        /// text rather than TextureName. No index copy is taken because this loop does not change
        /// the selection.
        /// </summary>
        private void quickExtractTexturesMultiple()
        {
            ImageFileFormat format = ImageFileFormat.Bmp;
            string extension = ".bmp";
            string directory = settings.getValue("lastExtractPath");

            switch (Convert.ToInt32(settings.getValue("lastFormat")))
            {
                case 0:
                    format = ImageFileFormat.Bmp;
                    extension = ".bmp";
                    break;
                case 1:
                    format = ImageFileFormat.Jpg;
                    extension = ".jpg";
                    break;
                case 2:
                    format = ImageFileFormat.Tga;
                    extension = ".tga";
                    break;
                case 3:
                    format = ImageFileFormat.Png;
                    extension = ".png";
                    break;
                case 4:
                    format = ImageFileFormat.Dds;
                    extension = ".dds";
                    break;
            }

            SBMain.Visible = false;
            SBProgress.Visible = true;

            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
            {
                SBProgress.Value = i;

                // An item with text road_01 and lastFormat 1 is written to
                // lastExtractPath\road_01.jpg.
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.
                    SelectedItems[i].Index,
                    directory + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Text) + extension, format);
            }

            SBProgress.Visible = false;
            SBMain.Visible = true;
        }

        /// SAVE FUNCTIONS
        ///
        public void extractBoth()
        {
            // Writes both the colour image and, where one applies, the alpha of every selected
            // texture into one chosen folder in one chosen format. Unlike extractMultiple, it does
            // not store the chosen folder as lastExtractPath.
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            DialogResult extractBrowser = folderBrowserDialog1.ShowDialog();
            if (extractBrowser != DialogResult.Cancel)
            {
                ImageFormatWindow imageFormatWindow = new ImageFormatWindow(this);
                imageFormatWindow.ShowDialog();

                // A Cancelled value of -1 ends the extract with nothing written. Otherwise Format
                // picks the image type with the same 0 to 4 mapping used elsewhere, defaulting to
                // BMP.
                if (imageFormatWindow.Cancelled != -1)
                {
                    ImageFileFormat format = ImageFileFormat.Bmp;
                    string extension = ".bmp";

                    switch (imageFormatWindow.Format)
                    {
                        case 0:
                            format = ImageFileFormat.Bmp;
                            extension = ".bmp";
                            break;
                        case 1:
                            format = ImageFileFormat.Jpg;
                            extension = ".jpg";
                            break;
                        case 2:
                            format = ImageFileFormat.Tga;
                            extension = ".tga";
                            break;
                        case 3:
                            format = ImageFileFormat.Png;
                            extension = ".png";
                            break;
                        case 4:
                            format = ImageFileFormat.Dds;
                            extension = ".dds";
                            break;
                    }

                    SBMain.Visible = false;
                    SBProgress.Visible = true;
                    // Maximum is the selection count, and Value runs from 0 to count - 1 in each
                    // of the two passes below, so the bar restarts for the alpha pass.
                    SBProgress.Maximum = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count;

                    // First pass: the colour image of every selected texture, named by its list
                    // text.
                    for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                    {
                        SBProgress.Value = i;
                        txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index,
                            folderBrowserDialog1.SelectedPath + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Text) + extension, format);
                    }

                    // The second pass works from a copy of the selected indexes because it selects
                    // items and moves selectedTexture.
                    int[] items = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];

                    for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                    {
                        items[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
                    }

                    for (int i = 0; i < items.Length; i++)
                    {
                        SBProgress.Value = i;
                        // An alpha file is written when UsingAlpha is set or when DXTCNumber is 9,
                        // so a type-9 texture gets one even without the flag.
                        if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[items[i]].UsingAlpha
                            || txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[items[i]].DXTCNumber == 9)
                        {
                            txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[items[i]].Selected = true;
                            selectedTexture = items[i];

                            // Finally, save the image!
                            generateAlpha();
                            TextureLoader.Save(folderBrowserDialog1.SelectedPath + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                                items[i]].AlphaName) + extension, format, alphaTexture);
                        }
                    }

                    SBProgress.Visible = false;
                    SBMain.Visible = true;
                }
            }
        }

        /// <summary>
        /// Sends exactly one selected item to a save dialog and any other count to the
        /// folder-and-format path. It does not call filesSelected, so with nothing selected the
        /// folder browser still appears and no file is written.
        /// </summary>
        public void extractAlphas()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count == 1)
            {
                extractAlphaSingle();
                return;
            }

            extractAlphaMultiple();
        }

        /// <summary>
        /// Offers a save dialog only when the entry at selectedTexture has UsingAlpha set;
        /// otherwise it shows only status 0192.
        /// </summary>
        private void extractAlphaSingle()
        {
            if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].UsingAlpha)
            {
                saveFileDialog1.Title = language.getValue("0190");
                // The dialog starts from the alpha name. getFormatFromString then picks the image
                // type from the chosen file name, not from the filter index.
                saveFileDialog1.FileName = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selectedTexture].AlphaName;
                saveFileDialog1.Filter = "Bitmap|*.bmp|DirectX Texture|*.dds|JPG Image|*.jpg|PNG Image|*.png|TGA Image|*.tga";

                DialogResult result = saveFileDialog1.ShowDialog();
                if (result != DialogResult.Cancel)
                {
                    generateAlpha();
                    TextureLoader.Save(saveFileDialog1.FileName, getFormatFromString(saveFileDialog1.FileName), alphaTexture);

                    // Stores the folder for later quick extracts by removing, from the full file
                    // name, the text that getLastSection returns for the backslash separator.
                    settings.setValue("lastExtractPath",
                        saveFileDialog1.FileName.Replace(commonTools.getLastSection(saveFileDialog1.FileName, '\\'), ""));
                }
                else
                {
                    SBMain.Text = language.getValue("0081");
                }
            }
            else
            {
                SBMain.Text = language.getValue("0192");
            }
        }

        /// <summary>
        /// Folder-and-format counterpart for alphas. After both dialogs are accepted, it stores the
        /// folder as lastExtractPath and then saves the alpha of each selected entry with
        /// UsingAlpha set, named by Path.GetFileName of its AlphaName.
        /// </summary>
        private void extractAlphaMultiple()
        {
            DialogResult extractBrowser = folderBrowserDialog1.ShowDialog();
            if (extractBrowser != DialogResult.Cancel)
            {
                ImageFormatWindow imageFormatWindow = new ImageFormatWindow(this);
                imageFormatWindow.ShowDialog();

                if (imageFormatWindow.Cancelled != -1)
                {
                    settings.setValue("lastExtractPath", folderBrowserDialog1.SelectedPath);

                    ImageFileFormat format = ImageFileFormat.Bmp;
                    string extension = ".bmp";

                    switch (imageFormatWindow.Format)
                    {
                        case 0:
                            format = ImageFileFormat.Bmp;
                            extension = ".bmp";
                            break;
                        case 1:
                            format = ImageFileFormat.Jpg;
                            extension = ".jpg";
                            break;
                        case 2:
                            format = ImageFileFormat.Tga;
                            extension = ".tga";
                            break;
                        case 3:
                            format = ImageFileFormat.Png;
                            extension = ".png";
                            break;
                        case 4:
                            format = ImageFileFormat.Dds;
                            extension = ".dds";
                            break;
                    }

                    SBMain.Visible = false;
                    SBProgress.Visible = true;

                    // Selected indexes are copied before the loop because the body selects items
                    // and changes selectedTexture.
                    int[] items = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];

                    int i = 0;
                    for (i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                    {
                        items[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
                    }

                    for (i = 0; i < items.Length; i++)
                    {
                        SBProgress.Value = i;

                        // Entries without UsingAlpha are skipped; unlike in extractBoth, a
                        // DXTCNumber of 9 on its own does not qualify.
                        if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[items[i]].UsingAlpha)
                        {
                            txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[items[i]].Selected = true;
                            selectedTexture = items[i];

                            generateAlpha();
                            TextureLoader.Save(folderBrowserDialog1.SelectedPath + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                                items[i]].AlphaName) + extension, format, alphaTexture);
                        }
                    }

                    SBProgress.Visible = false;
                    SBMain.Visible = true;
                }
            }
            else
            {
                // Status 0081 is shown only when the folder browser is cancelled; cancelling the
                // format window leaves the status unchanged.
                SBMain.Text = language.getValue("0081");
            }
        }

        /// <summary>
        /// Requires an open archive and a selection. One selected item then goes to a save dialog,
        /// and several go to folder-and-format extraction.
        /// </summary>
        public void extractTextures()
        {
            if (!ArchivesOpen())
            {
                return;
            }

            if (!filesSelected())
            {
                return;
            }

            if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count == 1)
            {
                extractSingle();
                return;
            }

            extractMultiple();
        }

        /// <summary>
        /// Writes the colour image of every selected item into a chosen folder in a chosen format.
        /// The folder is stored as lastExtractPath once both dialogs are accepted, before any file
        /// is written.
        /// </summary>
        private void extractMultiple()
        {
            DialogResult extractBrowser = folderBrowserDialog1.ShowDialog();
            if (extractBrowser != DialogResult.Cancel)
            {
                ImageFormatWindow imageFormatWindow = new ImageFormatWindow(this);
                imageFormatWindow.ShowDialog();

                if (imageFormatWindow.Cancelled != -1)
                {
                    settings.setValue("lastExtractPath", folderBrowserDialog1.SelectedPath);

                    ImageFileFormat format = ImageFileFormat.Bmp;
                    string extension = ".bmp";

                    switch (imageFormatWindow.Format)
                    {
                        case 0:
                            format = ImageFileFormat.Bmp;
                            extension = ".bmp";
                            break;
                        case 1:
                            format = ImageFileFormat.Jpg;
                            extension = ".jpg";
                            break;
                        case 2:
                            format = ImageFileFormat.Tga;
                            extension = ".tga";
                            break;
                        case 3:
                            format = ImageFileFormat.Png;
                            extension = ".png";
                            break;
                        case 4:
                            format = ImageFileFormat.Dds;
                            extension = ".dds";
                            break;
                    }

                    SBMain.Visible = false;
                    SBProgress.Visible = true;

                    for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                    {
                        SBProgress.Value = i;
                        // Each file is named from the item's list text with any folder part
                        // dropped, plus the chosen extension.
                        txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(
                            txdArchives[archivesTabControl.SelectedIndex].ListViewControl.
                            SelectedItems[i].Index,
                            folderBrowserDialog1.SelectedPath + "\\" + Path.GetFileName(txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Text) + extension, format);
                    }

                    SBProgress.Visible = false;
                    SBMain.Visible = true;
                }
            }
            else
            {
                SBMain.Text = language.getValue("0081");
            }
        }

        /// <summary>
        /// Lets the user name one output file for the texture at selectedTexture, starting from its
        /// TextureName, with the image type taken from the chosen file name.
        /// </summary>
        private void extractSingle()
        {
            saveFileDialog1.Title = language.getValue("0187");
            saveFileDialog1.FileName = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[
                selectedTexture].TextureName;
            saveFileDialog1.Filter = "Bitmap|*.bmp|DirectX Texture|*.dds|JPG Image|*.jpg|PNG Image|*.png|TGA Image|*.tga";

            DialogResult result = saveFileDialog1.ShowDialog();
            if (result != DialogResult.Cancel)
            {
                // Save as? Simple.
                // Which format?
                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(selectedTexture, saveFileDialog1.FileName, getFormatFromString(saveFileDialog1.FileName)))
                {
                    // The status and the stored folder are updated only when extractTexture
                    // returns true; a false result shows 0186 and leaves lastExtractPath as it
                    // was.
                    SBMain.Text = "1 " + language.getValue("0185");
                    settings.setValue("lastExtractPath", saveFileDialog1.FileName.Replace(commonTools.getLastSection(saveFileDialog1.FileName, '\\'), ""));
                }
                else
                {
                    SBMain.Text = language.getValue("0186");
                }
            }
            else
            {
                SBMain.Text = language.getValue("0081");
            }
        }
        #endregion

        #region Private Functions

        /// <summary>
        /// Opens a file from the recent list as a new tab unless the entry is the none placeholder,
        /// the file is missing, or isOpen reports it already open. Each of these cases sets its own
        /// status message.
        /// </summary>
        private void openRecent(string recentFile)
        {
            if (recentFile != "none")
            {
                // Valid

                if (File.Exists(recentFile))
                {
                    // Exists

                    if (!isOpen(recentFile, true))
                    {
                        // Not open

                        txdArchives = increaseArchiveArray(txdArchives);
                        // The archive array is grown by one and the new Archive is built in the
                        // last slot; a null Tab is taken as a failed load.
                        txdArchives[txdArchives.Length - 1] = new Archive(recentFile, 0,
                            this, renderer.Device);

                        if (txdArchives[txdArchives.Length - 1].Tab != null)
                        {
                            // Tab pages and txdArchives are kept in the same order, so the new tab
                            // sits at index Length - 1 and is selected there.
                            archivesTabControl.TabPages.Add(txdArchives[txdArchives.Length - 1].Tab);
                            archivesTabControl.TabPages[txdArchives.Length - 1].Selected = true;
                            addRecent(recentFile);

                            SBMain.Text = language.getValue("0056");
                            return;
                        }

                        // On a failed load, the slot just added is removed again so the array
                        // keeps matching the tab pages; no status is set.
                        txdArchives = removeArchiveFromArray(txdArchives, txdArchives.Length - 1);
                        return;
                    }

                    SBMain.Text = language.getValue("0060");
                    return;
                }

                SBMain.Text = language.getValue("0101");
                return;
            }

            SBMain.Text = language.getValue("0054");
        }

        /// <summary>
        /// Moves a file to the top of the ten-entry recent list stored in settings recent1 to
        /// recent10, then refreshes the menu.
        /// </summary>
        private void addRecent(string newRecent)
        {
            int isRecent = isOnRecentList(newRecent);
            if (isRecent == -1)
            {
                // Is not a recent entry.

                int nextValue = 0;
                // Shifts from the bottom up so each slot is read before it is overwritten:
                // recent10 takes recent9, and so on down to recent2 taking recent1. The old
                // recent10 is dropped.
                for(int i = 10; i > 1; i--)
                {
                    nextValue = i - 1;

                    settings.setValue("recent" + i, settings.getValue("recent" + nextValue));
                }

                settings.setValue("recent1", newRecent);
                populateRecentFileListing();
            }
            else
            {
                // Is a recent entry.
                // Needs to be changed.

                int nextValue = 0;
                // Only the slots above the file's current position move down, and its old slot is
                // overwritten. For a file found in slot 4, recent4 takes recent3, recent3 takes
                // recent2 and recent2 takes recent1, then recent1 gets the file, so no duplicate
                // remains.
                for (int i = isRecent; i > 1; i--)
                {
                    nextValue = i - 1;

                    settings.setValue("recent" + i, settings.getValue("recent" + nextValue));
                }

                settings.setValue("recent1", newRecent);
                populateRecentFileListing();
            }
        }

        /// <summary>
        /// Returns the 1-based slot holding the file, comparing without regard to case after
        /// trimming the argument, or -1 when it is absent. Only slots 1 to 9 are searched. A file
        /// held only in slot 10 is treated as new by addRecent, whose full shift overwrites slot
        /// 10, so the file still ends up listed once.
        /// </summary>
        private int isOnRecentList(string recentFile)
        {
            recentFile = recentFile.ToLower().Trim();
            for (int i = 1; i < 10; i++)
            {
                if (recentFile == settings.getValue("recent" + i).ToLower())
                {
                    return i;
                }
            }

            return -1;
        }

        /// <summary>
        /// Copies each recentN setting into the matching menu item's text, one-to-one for all ten
        /// slots.
        /// </summary>
        private void populateRecentFileListing()
        {
            recent1ToolStripMenuItem.Text = settings.getValue("recent1");
            recent2ToolStripMenuItem.Text = settings.getValue("recent2");
            recent3ToolStripMenuItem.Text = settings.getValue("recent3");
            recent4ToolStripMenuItem.Text = settings.getValue("recent4");
            recent5ToolStripMenuItem.Text = settings.getValue("recent5");
            recent6ToolStripMenuItem.Text = settings.getValue("recent6");
            recent7ToolStripMenuItem.Text = settings.getValue("recent7");
            recent8ToolStripMenuItem.Text = settings.getValue("recent8");
            recent9ToolStripMenuItem.Text = settings.getValue("recent9");
            recent10ToolStripMenuItem.Text = settings.getValue("recent10");
        }
        #endregion
    }
}
