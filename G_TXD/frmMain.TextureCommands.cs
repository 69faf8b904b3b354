/*
 * Carries out texture commands of the main form, most of them on the archive in the selected tab:
 * adding alpha images, importing textures by hand, from templates or from a list file, rebuilding
 * mip levels, searching every open archive, exporting to a templates folder, merging archive files
 * and passing textures through an external image editor. Most commands first check ArchivesOpen
 * and, where they act on chosen textures, filesSelected, then index
 * txdArchives[archivesTabControl.SelectedIndex] and set ChangesMade when they alter it. The
 * Direct3D device in renderer and the shared tempTexture field carry image data between steps:
 * level 0 is copied into tempTexture, the stored texture is rebuilt, and level 0 is copied back.
 * Results are reported in the SBMain status text, and SBProgress takes its place during longer
 * loops.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using System.ComponentModel;
using Microsoft.DirectX.Direct3D;

using CommonTools;
using TXD;

namespace G_TXD
{
    public partial class frmMain : System.Windows.Forms.Form
    {
        /// <summary>
        /// Lets the user pick one image for each selected texture that has no alpha yet, and merges
        /// that image in as the texture's alpha through generateTexture. While its file dialog is
        /// open, each candidate is the only selected row, so the list view shows which texture the
        /// dialog is for. Textures that already use alpha and files whose size differs count as
        /// failed. A cancelled dialog counts as neither.
        /// </summary>
        private void addAlpha()
        {
            int numAdded = 0;
            int numFailed = 0;
            
            if (!ArchivesOpen())
            { return; }

            if (!filesSelected())
            { return; }

            // makeSelectionList runs before unselectAll so that SelectedIndexes holds the current
            // selection before the list view is cleared, and the loop reads that saved list.
            txdArchives[archivesTabControl.SelectedIndex].makeSelectionList();
            txdArchives[archivesTabControl.SelectedIndex].unselectAll();

            DialogResult dr;
            ImageInformation imgInfo;
            openFileDialog1.Title = language.getValue("0282");
            openFileDialog1.Filter = language.getValue("0168") + "|*.bmp;*.jpg;*.png;*.tga;*.dds|Bitmap|*.bmp|JPEG Image|*.jpg|TGA Image|*.tga|PNG Image|*.png|Direct X Texture|*.dds";
            openFileDialog1.Multiselect = false;
            openFileDialog1.FileName = "";

            // This loop walks the SelectedIndexes snapshot rather than SelectedItems, because the
            // list view selection is cleared and changed item by item inside the loop.
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes.Length; i++)
            {
                // Only textures without alpha get a dialog; the rest add to numFailed in the else
                // branch below.
                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].UsingAlpha == false)
                {
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].Selected = true;
                    dr = openFileDialog1.ShowDialog();
                    if (dr != DialogResult.Cancel)
                    {
                        //load the image temporarily
                        imgInfo = TextureLoader.ImageInformationFromFile(openFileDialog1.FileName);
                        // check dimensions
                        if (imgInfo.Width == txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].Width
                            && imgInfo.Height == txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].Height)
                        {
                            // Reached only when the file's width and height equal the texture's,
                            // e.g. a 256x128 file for a 256x128 texture. tempTexture is dropped
                            // and replaced by the texture that generateTexture builds from the
                            // current image and the loaded file.
                            if (tempTexture != null)
                            { tempTexture = null; }
                            tempTexture = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.generateTexture(
                                 txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureImage,
                                 TextureLoader.FromFile(renderer.Device, openFileDialog1.FileName), imgInfo);
                            //copy the textures
                            SurfaceLoader.FromSurface(
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureImage.GetSurfaceLevel(0),
                                tempTexture.GetSurfaceLevel(0), Filter.None, 0);
                            // set alpha stuff
                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaUsed = 1;
                            // Because UsingAlpha is now set, running the command again on this
                            // texture counts it as failed at the check above.
                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].UsingAlpha = true;
                            // fix raster, mips etc
                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.checkRasterFormat(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
                            // add alpha name if it doesnt exist already
                            if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaName == "")
                            {
                                // An existing alpha name is kept. An empty one becomes the texture
                                // name plus "_a", e.g. "wall" gives "wall_a".
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].AlphaName = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureName + "_a";
                            }
                            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                            // Only this texture's row is repainted; the list is not rebuilt, so
                            // the saved selection indexes still match the rows.
                            txdArchives[archivesTabControl.SelectedIndex].repaintItem(txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]);
                            numAdded++;
                            // tempTexture's level 0 has already been copied into the stored
                            // texture, so the temporary texture is disposed here.
                            tempTexture.Dispose();
                        }
                        else { numFailed++; }
                        // generate mipmaps
                        txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureImage.GenerateMipSubLevels();
                        // The mip levels are rebuilt from level 0 with a linear filter for any
                        // chosen file, whether or not its size matched.
                        TextureLoader.FilterTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].TextureImage, 0, Filter.Linear);
                    }
                    // The texture is unselected again, so the next iteration starts with an empty
                    // selection.
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].SelectedIndexes[i]].Selected = false;
                }
                else { numFailed++; }
            }
            // The status text always gives the added count and appends the failed count only when
            // it is above zero. For example, 2 added and 0 failed shows only the first part.
            SBMain.Text = numAdded.ToString() + " " + language.getValue("0280");
            if (numFailed > 0)
            {
                SBMain.Text = SBMain.Text + ", " + numFailed.ToString() + " " + language.getValue("0281");
            }

            // Restores the selection that makeSelectionList saved before the loop.
            txdArchives[archivesTabControl.SelectedIndex].reselectItems();
        }

        /// <summary>
        /// Opens AddTextureWindow modally and appends the textures the user chose to the current
        /// archive, after cleanAddingTextures has dropped names the archive already has.
        /// inTemplates is passed on to the window; addFromTemplates calls this method with true. An
        /// Indicator of 1 marks an accepted dialog, and any other value only sets a status text.
        /// </summary>
        private void addTextures(bool inTemplates = false)
        {
            AddTextureWindow atw;

            if (!ArchivesOpen())
            { return; }

            atw = new AddTextureWindow(this, null);
            atw.InTemplates = inTemplates;
            atw.ShowDialog();

            if (atw.Indicator == 1)
            {
                // only allow import of non-matching names
                atw.Textures = cleanAddingTextures(archivesTabControl.SelectedIndex, atw.Textures);
                // If addTextures returns false, the failure status is set, but the list is still
                // rebuilt and ChangesMade is still set below.
                if (!txdArchives[archivesTabControl.SelectedIndex].TextureArchive.addTextures(atw.Textures))
                {
                    SBMain.Text = language.getValue("0184");
                    txdArchives[archivesTabControl.SelectedIndex].populateList();
                }
                txdArchives[archivesTabControl.SelectedIndex].populateList();
                // The last row is selected only when the list has rows, so an empty list never
                // reads Items[-1].
                if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count != 0)
                { txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count - 1].Selected = true; }
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            }
            else
            {
                SBMain.Text = language.getValue("0169");
            }
            // The texture count line is refreshed whether or not the dialog was accepted.
            SBCount.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length.ToString() + " " + language.getValue("0024");
            // atw is disposed only after its Textures and Indicator have been read.
            atw.Dispose();
        }

        /// <summary>
        /// Returns the entries of originalList whose trimmed, lower-case name matches no
        /// LowerTextureName in archive index, keeping their order. As it goes, it sets the matching
        /// entries of the caller's array to null, then copies the remaining entries into a new
        /// array of the exact size. For example, incoming "Road", " grass " and "sky" checked
        /// against an archive holding road and grass returns only sky. Names repeated within the
        /// incoming list are not compared with each other, so both copies survive.
        /// </summary>
        private AddingTexture[] cleanAddingTextures(int index, AddingTexture[] originalList)
        {
            int i = 0;
            int j = 0;
            int removed = 0;
            string checkString = "";

            for (i = 0; i < originalList.Length; i++)
            {
                checkString = originalList[i].TextureName.ToLower().Trim();
                for (j = 0; j < txdArchives[index].TextureArchive.Textures.Length; j++)
                {
                    if (checkString == txdArchives[index].TextureArchive.Textures[j].LowerTextureName)
                    {
                        originalList[i] = null;
                        removed++;
                        // break stops at the first match, so removed grows by at most one per
                        // entry, which keeps the size of the new array correct.
                        break;
                    }
                }
            }
            // An empty or fully matched list gives a zero-length array, not null.
            AddingTexture[] temp = new AddingTexture[originalList.Length - removed];
            j = 0;
            for (i = 0; i < originalList.Length; i++)
            {
                if (originalList[i] != null)
                {
                    temp[j] = originalList[i];
                    j++;
                }
            }
            return temp;
        }

        /// <summary>
        /// Asks for a mip level count with NumberWindow and rebuilds each selected texture with
        /// that many levels. Only level 0 survives the rebuild: it is copied into tempTexture,
        /// TextureImage is replaced by a new managed texture of the same size and format with the
        /// new level count, level 0 is copied back and the lower levels are regenerated from it.
        /// Textures whose BytesPerPixel is 32 or 8 are skipped with their own status message.
        /// </summary>
        private void genMipMaps()
        {
            if (!ArchivesOpen())
            { return; }

            if (!filesSelected())
            { return; }

            NumberWindow nw = new NumberWindow(" G-TXD - " + language.getValue("0198"), language.getValue("0199"), language.getValue("0106"), language.getValue("0189"), 2);
            nw.ShowDialog();

            // A Cancel value of 0 and an Error value of 1 each end the command with their own
            // status text at the bottom.
            if (nw.Cancel != 0)
            {
                if (nw.Error != 1)
                {
                    for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
                    {
                        if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].BytesPerPixel != 32
                        && txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].BytesPerPixel != 8)
                        {
                            try
                            {
                                if (tempTexture != null)
                                { tempTexture.Dispose(); }
                                // A new device texture is made for every selected texture, so the
                                // previous tempTexture is disposed first.
                                tempTexture = new Texture(renderer.Device,
                                                          txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Width,
                                                          txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Height,
                                                          nw.Number, Usage.None,
                                                          txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureFormat,
                                                          Pool.Managed);
                                // copy first level over
                                SurfaceLoader.FromSurface(tempTexture.GetSurfaceLevel(0), txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GetSurfaceLevel(0), Filter.None, 0);

                                // The stored texture is recreated with nw.Number levels. Level 0
                                // was copied into tempTexture first because the new texture starts
                                // without the old pixels.
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage =
                                new Texture(renderer.Device,
                                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Width,
                                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Height,
                                            nw.Number, Usage.None,
                                            txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureFormat,
                                            Pool.Managed);
                                //copy first level back
                                SurfaceLoader.FromSurface(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GetSurfaceLevel(0), tempTexture.GetSurfaceLevel(0), Filter.None, 0);
                                //set mipmaps
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].MipMaps = (byte)nw.Number;

                                //fix the crapy mipmaps
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GenerateMipSubLevels();
                                TextureLoader.FilterTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage, 0, Filter.Linear);
                                // fix raster type
                                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.GameType == (int)GameTypeEnum.SA)
                                {
                                    // The raster format is forced only in San Andreas archives.
                                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].RasterFormat = 33280;
                                }

                                // tempTexture is disposed inside the try, so if an earlier step
                                // throws, it is disposed instead at the start of the next texture
                                // or the next command.
                                tempTexture.Dispose();
                                // updateProperties and the status text run once per texture, so
                                // when several textures are selected, the last one's result is
                                // what stays shown.
                                updateProperties();
                                SBMain.Text = nw.Number.ToString() + " " + language.getValue("0201");
                                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                            }
                            catch (InvalidCallException)
                            { SBMain.Text = language.getValue("0202"); }
                        }
                        else { SBMain.Text = language.getValue("0341"); }
                    }
                }
                else { SBMain.Text = language.getValue("0200"); }
            }
            else { SBMain.Text = language.getValue("0228"); }
        }

        /// <summary>
        /// Performs the same rebuild as genMipMaps, keeping level 0, on the selected items of the
        /// current tab, with the level count passed in. It skips the format check, the raster
        /// format change, updateProperties and the ArchivesOpen and filesSelected checks. A failed
        /// texture only sets the error status, and the loop moves on. ChangesMade is set after the
        /// loop even when no texture was rebuilt or nothing was selected.
        /// </summary>
        public void searchGenMipMaps(int numMaps)
        {
            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
            {
                try
                {
                    if (tempTexture != null)
                    { tempTexture.Dispose(); }
                    tempTexture = new Texture(renderer.Device,
                                              txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Width,
                                              txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Height,
                                              numMaps, Usage.None,
                                              txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureFormat,
                                              Pool.Managed);
                    // copy first level over
                    SurfaceLoader.FromSurface(tempTexture.GetSurfaceLevel(0), txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GetSurfaceLevel(0), Filter.None, 0);

                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage =
                    new Texture(renderer.Device,
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Width,
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].Height,
                                numMaps, Usage.None,
                                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureFormat,
                                Pool.Managed);
                    //copy first level back
                    SurfaceLoader.FromSurface(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GetSurfaceLevel(0), tempTexture.GetSurfaceLevel(0), Filter.None, 0);
                   // set maps
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].MipMaps = (byte)numMaps;

                    //fix the crapy mipmaps
                    txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GenerateMipSubLevels();
                    TextureLoader.FilterTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage, 0, Filter.Linear);
                    // If an earlier step threw, this line is skipped, and the next iteration
                    // disposes tempTexture before creating a new one.
                    tempTexture.Dispose();
                }
                catch (InvalidCallException)
                { SBMain.Text = language.getValue("0202"); }
            }
            txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
        }

        /// <summary>
        /// Opens SearchWindow without blocking, so the main form stays usable while it is shown. It
        /// is given this form, whose public searchFor, unselectAll and restoreSelection methods
        /// follow below.
        /// </summary>
        private void search()
        {
            if (!ArchivesOpen())
            { return; }
            SearchWindow sw = new SearchWindow(this);
            sw.Show();
        }

        /// <summary>
        /// Searches every open archive, not just the current tab, for textures whose lower-case
        /// texture or alpha name contains the trimmed, lower-case search string. It returns one
        /// SearchResult of archive index and texture index per hit, in archive order. When nothing
        /// matches it returns null, not an empty array, so callers must test for null. An empty
        /// search string is contained in every name, so it returns every texture.
        /// </summary>
        public SearchResult[] searchFor(string searchString)
        {
            int i = 0;
            int j = 0;
            searchString = searchString.ToLower().Trim();
            SearchResult[] sr = null;

            // The progress bar replaces the status text during the scan. Its Value is set before
            // each archive and runs from 0 to Length - 1.
            SBMain.Visible = false;
            SBProgress.Visible = true;
            SBProgress.Maximum = txdArchives.Length;
            for (i = 0; i < txdArchives.Length; i++)
            {
                SBProgress.Value = i;
                for (j = 0; j < txdArchives[i].TextureArchive.Textures.Length; j++)
                {
                    if (txdArchives[i].TextureArchive.Textures[j].LowerTextureName.Contains(searchString)
                     || txdArchives[i].TextureArchive.Textures[j].LowerAlphaName.Contains(searchString))
                    {
                        if (sr == null)
                        { sr = new SearchResult[0]; }
                        // increaseSRArray grows the array by one slot per hit, so the new result
                        // always goes in the last slot.
                        sr = increaseSRArray(sr);
                        sr[sr.Length - 1] = new SearchResult(i, j);
                    }
                }
            }
            SBProgress.Visible = false;
            SBMain.Visible = true;
            return sr;
        }

        /// <summary>
        /// Returns a copy of originalArray that is one slot longer, with the new last slot left
        /// null for the caller to fill; e.g. 3 results become an array of 4.
        /// </summary>
        private SearchResult[] increaseSRArray(SearchResult[] originalArray)
        {
            SearchResult[] nnarr = new SearchResult[originalArray.Length + 1];
            for (int i = 0; i < originalArray.Length; i++)
            { nnarr[i] = originalArray[i]; }
            return nnarr;
        }

        /// <summary>
        /// Records and then clears the selection of every open archive. makeSelectionList runs
        /// before each archive's unselectAll so the selection is recorded before it is cleared.
        /// </summary>
        public void unselectAll()
        {
            for (int i = 0; i < txdArchives.Length; i++)
            {
                txdArchives[i].makeSelectionList();
                txdArchives[i].unselectAll();
            }
        }

        /// <summary>
        /// Calls reselectItems on every open archive, the step that reverses unselectAll above.
        /// </summary>
        public void restoreSelection()
        {
            for (int i = 0; i < txdArchives.Length; i++)
            {
                txdArchives[i].reselectItems();
            }
        }

        /// <summary>
        /// Exports each selected texture of the current tab as a BMP, named after the texture, into
        /// the templates folder under the application directory. When UsingAlpha is set, its alpha
        /// is exported as a second BMP named after AlphaName. A name that resolves to a path
        /// outside that folder is skipped.
        /// </summary>
        public void addToTemplates()
        {
            if (!ArchivesOpen())
            { return; }

            if (!filesSelected())
            { return; }

            // The indices are copied first because generateAlpha below works on the list view
            // selection, and selecting each texture with an alpha changes SelectedItems in the loop.
            int[] selT = new int[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count];
            int i = 0;

            for (i = 0; i < selT.Length; i++)
            {
                selT[i] = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index;
            }

            // The folder path ends with a separator, so appending a name puts the file directly
            // inside the folder, e.g. templates\wall.bmp.
            string templatesFolder = Application.StartupPath + "\\templates\\";
            for (i = 0; i < selT.Length; i++)
            {
                string texturePath = templatesFolder + txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selT[i]].TextureName + ".bmp";
                // A texture whose name leads out of the folder, e.g. "..\wall", which resolves
                // beside the folder, is skipped together with its alpha.
                if (!isInsideFolder(templatesFolder, texturePath))
                { continue; }
                txdArchives[archivesTabControl.SelectedIndex].TextureArchive.extractTexture(selT[i],
                                                                                                texturePath,
                                                                                                Microsoft.DirectX.Direct3D.ImageFileFormat.Bmp);
                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selT[i]].UsingAlpha == true)
                {
                    string alphaPath = templatesFolder + txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[selT[i]].AlphaName + ".bmp";
                    // Only the alpha is skipped here, because the texture image has already been
                    // written above.
                    if (!isInsideFolder(templatesFolder, alphaPath))
                    { continue; }
                    // generateAlpha works on selectedTexture, so this texture is selected and made
                    // selectedTexture before the call. alphaTexture then holds its result.
                    txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[selT[i]].Selected = true;
                    selectedTexture = selT[i];
                    generateAlpha();
                    // alphaTexture, which generateAlpha has just filled, is saved as the alpha
                    // BMP.
                    TextureLoader.Save(alphaPath,
                                       ImageFileFormat.Bmp, alphaTexture);
                }
            }
            // This count is read after the loop, so it includes the items selected for their alphas.
            SBMain.Text = txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count.ToString() + " " + language.getValue("0272");
        }

        /// <summary>
        /// Resolves both paths with Path.GetFullPath and tests, ignoring case, whether the file's
        /// full path begins with the folder's. The folder is first given exactly one trailing
        /// separator. As a result, C:\app\templatesOld\x.bmp does not pass for C:\app\templates,
        /// while C:\app\templates\x.bmp does.
        /// </summary>
        private static bool isInsideFolder(string folder, string path)
        {
            string baseFull = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            return Path.GetFullPath(path).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Uses the whole addTextures flow, with InTemplates set on the window.
        /// </summary>
        private void addFromTemplates()
        {
            addTextures(true);
        }

        /// <summary>
        /// Builds a new archive from the output file and the list of input files given in
        /// MergeWindow. Each input is loaded on the render device, merged into the output and then
        /// disposed. After the loop, the output is saved, disposed and its path passed to
        /// openFileCheck. ArchiveFormat 0, 1 and 2 select GTA3, GTAVC and SA; any other value
        /// leaves the GameType that the constructor set.
        /// </summary>
        private void mergeArchives()
        {
            int i;
            MergeWindow mw = new MergeWindow(this);
            mw.ShowDialog();
            if (!mw.Cancelled)
            {
                TXDArchive outputArchive = new TXDArchive(mw.outputFile, 0, 0);
                switch (mw.ArchiveFormat)
                {
                    case 0:
                        outputArchive.GameType = (int)GameTypeEnum.GTA3;
                        break;
                    case 1:
                        outputArchive.GameType = (int)GameTypeEnum.GTAVC;
                        break;
                    case 2:
                        outputArchive.GameType = (int)GameTypeEnum.SA;
                        break;
                }

                SBMain.Visible = false;
                SBProgress.Visible = true;

                TXDArchive mergeFrom = null;
                string[] inFiles = mw.archiveFiles();
                // Progress is counted in input files; Value is set before each load, so it reaches
                // Length - 1.
                SBProgress.Maximum = inFiles.Length;
                for (i = 0; i < inFiles.Length; i++)
                {
                    SBProgress.Value = i;
                    mergeFrom = new TXDArchive(inFiles[i]);
                    mergeFrom.loadFile(renderer.Device, 0);
                    outputArchive.mergeArchive(mergeFrom);
                    // The merge made copies of its textures, so each source is released here.
                    mergeFrom.Dispose();
                }

                SBProgress.Visible = false;
                SBMain.Visible = true;

                // Saving happens only after every input has been merged, and openFileCheck
                // receives the output path only after the in-memory archive has been disposed.
                outputArchive.saveFile();

                outputArchive.Dispose();
                openFileCheck(mw.outputFile);
            }
            else { SBMain.Text = language.getValue("0268"); }
        }

        /// <summary>
        /// Once an archive is open, opens DFFCheck without blocking and passes it this form.
        /// </summary>
        private void dffChecker()
        {
            if (!ArchivesOpen())
            { return; }
            DFFCheck dc = new DFFCheck(this);
            dc.Show();
        }

        /// <summary>
        /// Asks for a text file and hands it to addTXDBuilderList; a cancelled dialog only sets a
        /// status text.
        /// </summary>
        private void importSteveList()
        {
            if (!ArchivesOpen())
            { return; }

            openFileDialog1.Title = language.getValue("0226");
            openFileDialog1.Filter = "Text files|*.txt";
            openFileDialog1.FileName = "";
            DialogResult dr = openFileDialog1.ShowDialog();
            if (dr != DialogResult.Cancel)
            {
                addTXDBuilderList(openFileDialog1.FileName);
            }
            else { SBMain.Text = language.getValue("0227"); }
        }

        /// <summary>
        /// Reads a list file whose first line must be exactly [TXDList] and whose second line holds
        /// a count after an equals sign, then collects the text after each later line that starts
        /// with path=. For example, the lines [TXDList], count=2, path=a.png, x, path=b.png give
        /// {"a.png", "b.png"}. It returns null when the header differs and an empty array when the
        /// count is 0. When fewer path lines than the count follow, the trailing entries stay null.
        /// </summary>
        public string[] getTBFiles(string file)
        {
            string[] txdNames;
            // The reader is closed on every way out, the missing header and a bad count line too.
            using (StreamReader sr = new StreamReader(file))
            {
                string buffer = sr.ReadLine();
                if (buffer == "[TXDList]")
                {
                    buffer = sr.ReadLine();
                    string[] strArr = buffer.Split('=');
                    // A line with no equals sign, or with no number after it, throws here; the
                    // using block still closes the reader.
                    int count = Convert.ToInt32(strArr[1]);

                    txdNames = new string[count];
                    // With a count of 0, the remaining lines are not read and the empty array is
                    // returned.
                    if (count != 0)
                    {
                        // count is reused from here on as the write position for the names.
                        count = 0;
                        while (sr.Peek() != -1)
                        {
                            buffer = sr.ReadLine();
                            if (buffer.StartsWith("path="))
                            {
                                // Remove(0, 5) drops the five characters of "path=" and keeps the
                                // rest of the line as written, spaces included.
                                buffer = buffer.Remove(0, 5);
                                    txdNames[count] = buffer;
                                count++;
                            }
                        }
                    }
                }
                else { return null; }
            }
            return txdNames;
        }

        /// <summary>
        /// Passes the names read by getTBFiles to AddTextureWindow and adds its result to the
        /// current archive. The archive's DebugMessages are reported in the status text on success
        /// and in a message box on failure. Unlike addTextures, it does not pass the result through
        /// cleanAddingTextures. A file without the [TXDList] header ends the command with no
        /// message.
        /// </summary>
        private void addTXDBuilderList(string file)
        {

            string[] txdTexs = getTBFiles(file);
            if (txdTexs == null)
            { return; }
            AddTextureWindow aww = new AddTextureWindow(this, txdTexs);
            aww.ShowDialog();
            // Focus returns input to the main form once the modal window has closed.
            Focus();
            if (aww.Indicator == 1)
            {
                if (txdArchives[archivesTabControl.SelectedIndex].TextureArchive.addTextures(aww.Textures))
                {
                    SBMain.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.DebugMessages + " " + language.getValue("0170");
                }
                else
                {
                    SBMain.Text = language.getValue("0184");
                    MessageBox.Show(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.DebugMessages, "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                txdArchives[archivesTabControl.SelectedIndex].populateList();
                // As in addTextures, the last row is selected only when the list is not empty.
                if (txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count != 0)
                { txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.Items.Count - 1].Selected = true; }
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
            }
            else
            {
                SBMain.Text = language.getValue("0169");
            }
            // The texture count line is refreshed whether or not the dialog was accepted.
            SBCount.Text = txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures.Length.ToString() + " " + language.getValue("0024");

            aww.Dispose();
        }

        /// <summary>
        /// Sends each selected texture of the current tab through the image editor named in
        /// settings. The texture is saved as a BMP in the temp folder, the editor is started on
        /// that file, and a message box waits until the user confirms; the edited file is then
        /// loaded back into level 0. Each selection index i gets its own file: edit_temp_0.bmp,
        /// edit_temp_1.bmp and so on. If no editor is set, setImageEditor is offered once, and the
        /// command stops if the editor is still unset.
        /// </summary>
        public void editTextures()
        {
            if (!ArchivesOpen())
            { return; }

            if (!filesSelected())
            { return; }

            if (settings.getValue("imageEditor") == "")
            {
                MessageBox.Show(language.getValue("0205"), "G-TXD", MessageBoxButtons.OK, MessageBoxIcon.Error);
                setImageEditor();
                if (settings.getValue("imageEditor") == "")
                { return; }
            }
            bool errored = false;

            for (int i = 0; i < txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems.Count; i++)
            {
                try
                {
                    // The save path and the path given to the editor name the same file; one is
                    // built by concatenation and the other by Path.Combine.
                    TextureLoader.Save(Application.StartupPath + "\\temp\\edit_temp_" + i.ToString() + ".bmp",
                                       ImageFileFormat.Bmp, txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage);
                    // Process.Start does not wait for the editor, so the message box below is what
                    // holds the loop until the edit is done. An editor that cannot be started
                    // throws Win32Exception.
                    Process.Start(settings.getValue("imageEditor"), Path.Combine(Application.StartupPath, "temp", "edit_temp_" + i.ToString() + ".bmp"));
                    DialogResult dr = MessageBox.Show(language.getValue("0195") + "\r\n" + language.getValue("0203"),
                                      "G-TXD - " + language.getValue("0204"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
                    // Cancel leaves the stored texture as it was; the temp file stays on disk.
                    if (dr != DialogResult.Cancel)
                    {
                        if (tempTexture != null)
                        { tempTexture.Dispose(); }
                        tempTexture = TextureLoader.FromFile(renderer.Device, Application.StartupPath + "\\temp\\edit_temp_" + i.ToString() + ".bmp");
                        // Only level 0 takes the edited pixels. GenerateMipSubLevels alone does
                        // nothing to a texture made without automatic mip maps, so FilterTexture
                        // rebuilds the lower levels from level 0, as the other rebuilds here do.
                        SurfaceLoader.FromSurface(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GetSurfaceLevel(0), tempTexture.GetSurfaceLevel(0), Filter.None, 0);
                        txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage.GenerateMipSubLevels();
                        TextureLoader.FilterTexture(txdArchives[archivesTabControl.SelectedIndex].TextureArchive.Textures[txdArchives[archivesTabControl.SelectedIndex].ListViewControl.SelectedItems[i].Index].TextureImage, 0, Filter.Linear);
                    }
                }
                catch (Win32Exception)
                {
                    // The first failure to start the editor ends the loop, and errored then
                    // selects the failure status instead of setting ChangesMade.
                    MessageBox.Show(language.getValue("0274") + "\r\n" + language.getValue("0275"), language.getValue("0099"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                    errored = true;
                    break;
                }
            }
            // ChangesMade is set whenever the loop ran without an editor failure, even if every
            // edit was cancelled.
            if (!errored)
            {
                txdArchives[archivesTabControl.SelectedIndex].ChangesMade = true;
                SBMain.Text = language.getValue("0206");
            }
            else
            { SBMain.Text = language.getValue("0276"); }
        }
    }
}
