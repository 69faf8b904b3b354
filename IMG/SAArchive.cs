using System;
using System.IO;
using CommonTools;
using System.Windows.Forms;

namespace IMG
{
    class SAArchive : IMGArchive
    {
        CommonTools.CommonTools commonTools = new CommonTools.CommonTools();



        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="file">File to set the *.DIR and *.IMG</param>
        public SAArchive(string file)
        {

            this.imgFile = file;
            this.isSanIMG = true;
            loadDIR();


        }


        /// <summary>
        /// Loads the dir of this archive into memory
        /// </summary>
        public  void loadDIR()
        {
            BinaryReader br = new BinaryReader(File.Open(this.imgFile, FileMode.Open, FileAccess.Read));
            long numFiles = br.ReadInt32();
            if(numFiles != 844252502)
            {
                this.debugMessages = "Not a version 2.0 img archive";
                this.imgFile = null;
                br.Close();
                return;
            }

            numFiles = br.ReadInt32();
            if(numFiles < 0 || numFiles > (br.BaseStream.Length - 8) / 32)
            {
                this.debugMessages = "Invalid number of entries in img archive";
                this.imgFile = null;
                br.Close();
                return;
            }

            this.archiveFiles = new DIRItem[numFiles];
            
            for(int i = 0;i<numFiles;i++)
            {
                this.archiveFiles[i] = new DIRItem(br.ReadInt32(), br.ReadInt32(), this.commonTools.getNullTerminatedString(this.commonTools.getStringFromBytes(br.ReadBytes(24))));
            }
            
            this.dirLastMod = File.GetLastWriteTime(this.imgFile);
            this.imgLastMod = File.GetLastWriteTime(this.imgFile);

            br.Close();
        }

        /// <summary>
        /// Saves the dir in this archive to disc
        /// </summary>
        /// <returns>true if saves ok</returns>
        public bool saveDIR()
        {
            int orig_TYPE = 844252502;
            long num_BOUNDARY = 0;
            #region SAVE_DIR
            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile, FileMode.Open));

            bw.Write(orig_TYPE);
            bw.Write(this.archiveFiles.Length);

            for(int i = 0;i<this.archiveFiles.Length;i++)
            {
                if(!this.archiveFiles[i].Deleted)
                {
                    bw.Write(Convert.ToInt32(this.archiveFiles[i].Offset));
                    bw.Write(Convert.ToInt32(this.archiveFiles[i].Size));
                    bw.Write(this.commonTools.getCharArray(this.commonTools.getNullPaddedString(this.archiveFiles[i].Name,24)));
                }
            }
            orig_TYPE = 8 + (this.archiveFiles.Length * 32);
            while(num_BOUNDARY < orig_TYPE)
            {
                num_BOUNDARY += 2048;
            }
            num_BOUNDARY -= orig_TYPE;
            byte[] bad = new byte[num_BOUNDARY];
            bw.Write(bad);
            bw.Close();
            #endregion

            return true;
        }

        /// <summary>
        /// Extracts a file from the *.IMG to the specifed location
        /// Doesn't decompress
        /// </summary>
        /// <param name="output">Place to store file locally</param>
        /// <param name="index">index position from listview</param>
        public bool extractPureFile(string output,int index)
        {
            BinaryWriter bw = new BinaryWriter(File.Create(output));

            BinaryReader br = new BinaryReader(File.Open(this.imgFile, FileMode.Open, FileAccess.Read));


            br.BaseStream.Position = this.archiveFiles[index].Offset * 2048;
            br.BaseStream.Position += 4;
            long sizeToRead = br.ReadInt32();
            br.BaseStream.Position -= 8;
            sizeToRead += 12;
            byte[] data = new byte[sizeToRead];
            data = br.ReadBytes(data.Length);
            bw.Write(data);
            br.Close();
            bw.Close();

            return true;
        }
            
        /// <summary>
        /// Extracts a file from the *.IMG to the specifed location
        /// </summary>
        /// <param name="output">Place to store file locally</param>
        /// <param name="index">index position from listview</param>
        public bool extractFile(string output,int index)
        {
            BinaryWriter bw = new BinaryWriter(File.Create(output));

            BinaryReader br = new BinaryReader(File.Open(this.imgFile, FileMode.Open, FileAccess.Read));


            br.BaseStream.Position = this.archiveFiles[index].Offset * 2048;

            byte[] data = new byte[this.archiveFiles[index].Size * 2048];
            data = br.ReadBytes(data.Length);
            bw.Write(data);
            br.Close();
            bw.Close();

            return true;
        }


        /// <summary>
        /// Modifies fileNames to be the files to add 
        /// in order of occurence
        /// </summary>
        /// <param name="files">Files to add</param>
        public bool addFile(string[] files)
        {
            this.getGreatestOffset();
            this.getLowestOffset();
            this.getDIRGap();

            int firstNewIndex = this.archiveFiles.Length;
            this.increaseArchiveFiles(files.Length);
            long offset = 0;
            long size = 0;
            long lastOffset = 0;
            string truncatedPath = "";
            byte[] data;
            BinaryReader br;
            BinaryWriter bw;

            bw = new BinaryWriter(File.Open(this.imgFile,FileMode.Open));
            
            if(this.greatestOffset == 0 && this.archiveFiles[0] == null)
            {
                offset = 8 + (files.Length * 32);
                while(size < offset)
                {
                    size += 2048;
                }
                lastOffset = size;
                data = new byte[size];
                bw.Write(data);
            }
            else
            {
                offset = (files.Length * 32);
                //Here lies the dreaded problem of pain, If you write data to the area after the DIR then the archive becomes corrupt
                //so to go around that you must close the file strea, and move the colliding file onto the end
                if(offset > this.dirGap)
                {
                    bw.Close();
                    while(offset > this.dirGap)
                    {
                        this.moveLowestFile();
                    }

                    bw = new BinaryWriter(File.Open(this.imgFile, FileMode.Open));
                }
                lastOffset = (archiveFiles[greatestOffset].Offset * 2048 + (archiveFiles[greatestOffset].Size * 2048));
            }
           

            for(int i =0;i<files.Length;i++)
            {
                
                try
                {
                    br = new BinaryReader(File.Open(files[i],FileMode.Open,FileAccess.Read));
                }
                catch
                {
                    //Keep what is done so far: close the archive and save its directory
                    bw.Close();
                    Array.Resize(ref this.archiveFiles, firstNewIndex + i);
                    this.saveDIR();
                    throw;
                }
                
                data = new byte[br.BaseStream.Length];
                data = br.ReadBytes(data.Length);

                bw.BaseStream.Position = lastOffset;
                bw.Write(data);
    
                size = 0;
                
                while(size < data.Length) size += 2048;
            
                
                truncatedPath = this.commonTools.getLastSection(files[i],'\\');                                    
                if(truncatedPath.Length > 24) truncatedPath = this.getTruncatedName(truncatedPath);            

                this.archiveFiles[firstNewIndex + i] = new DIRItem((lastOffset/2048),(size/2048),truncatedPath);
  
                lastOffset += size;
                  
                
                size -= data.Length;
                data = new byte[size];
  
                bw.Write(data);                

                br.Close();
                

            }
            
            bw.Close();
             
            this.saveDIR();
            return true;
        }
        /// <summary>
        /// Moves the file starting at the lowest offset
        /// onto the end of the archive, and updates the locals
        /// </summary>
        private void moveLowestFile()
        {
            this.getLowestOffset();
            this.getGreatestOffset();

            BinaryReader br = new BinaryReader(File.Open(this.imgFile,FileMode.Open));
            byte[] tempBlock;
            long offset;
            offset = (this.archiveFiles[this.lowestOffset].Offset * 2048);

            br.BaseStream.Position = offset;
         
            tempBlock = new byte[(this.archiveFiles[this.lowestOffset].Size*2048)];
            tempBlock = br.ReadBytes(tempBlock.Length);
            br.Close();

            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile,FileMode.Open));

            offset = ((this.archiveFiles[this.greatestOffset].Offset * 2048) + (this.archiveFiles[this.greatestOffset].Size * 2048));
            bw.BaseStream.Position = offset;
        
            bw.Write(tempBlock);
            bw.Close();

            this.archiveFiles[this.lowestOffset].Offset = (offset / 2048);
            this.dirGap += (this.archiveFiles[this.lowestOffset].Size * 2048);
            
            this.greatestOffset = this.lowestOffset;
            this.getLowestOffset();

        }
        /// <summary>
        /// Rebuilds the archive so that the files aren't fragmented and
        /// allows us to grow archives that other programs can't
        /// </summary>
        /// <returns>True if rebuild went ok</returns>
        public bool rebuild(ToolStripProgressBar pb)
        {
            this.getGreatestOffset();
            this.getLowestOffset();
            pb.Maximum = this.archiveFiles.Length * 2;
            pb.Value = 0;

            BinaryReader br = new BinaryReader(File.Open(this.imgFile,FileMode.Open));
            BinaryWriter bw = new BinaryWriter(File.Create(this.imgFile + ".tmp"));


            long nextOffset = 0;
            long num_TYPE = 0;
            long num_BOUNDARY = 0;
            int directory_TYPE = 844252502;
            int i = 0;
            
            
            #region SAVE_DIR
            bw.Write(directory_TYPE);
            bw.Write(this.archiveFiles.Length);

            num_BOUNDARY = 8 + (this.archiveFiles.Length * 32);
            while(num_TYPE < num_BOUNDARY)
            {
                num_TYPE += 2048;
            }

            nextOffset = num_TYPE;
            num_TYPE -= num_BOUNDARY;

            for(i =0;i<this.archiveFiles.Length;i++)
            {
                pb.Value++;

                bw.Write(Convert.ToInt32(nextOffset/2048));
                bw.Write(Convert.ToInt32(this.archiveFiles[i].Size));
                bw.Write(this.commonTools.getCharArray(this.commonTools.getNullPaddedString(this.archiveFiles[i].Name,24)));
                nextOffset += (this.archiveFiles[i].Size * 2048);
            }
          
                byte[] filler = new byte[num_TYPE];
                bw.Write(filler);
            #endregion
            for(i=0;i<this.archiveFiles.Length;i++)
            {
                pb.Value++;
                br.BaseStream.Position = (this.archiveFiles[i].Offset * 2048);
 
                filler = new byte[(this.archiveFiles[i].Size * 2048)];
                filler = br.ReadBytes(filler.Length);
    
                bw.Write(filler);
    
            }
            bw.Close();
            br.Close();
            File.Delete(this.imgFile);
            File.Move(this.imgFile + ".tmp",this.imgFile);
            loadDIR();

            return true;
        }
        
        
        
        
       
      
        /// <summary>
        /// Replaces files
        /// </summary>
        /// <param name="indexes">Which files to replace</param>
        /// <param name="files">The new files</param>
        public bool replaceFiles(int[] indexes,string[] files)
        {

            FileInfo fi;
            long j =0, curOffset = 0;
            byte[] data;
            
            BinaryReader br;

            
            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile,FileMode.Open));

           
            for(int i = 0;i<indexes.Length;i++)
            {
                fi = new FileInfo(files[i]);
                
                try
                {
                    br = new BinaryReader(File.Open(files[i],FileMode.Open,FileAccess.Read));
                }
                catch
                {
                    //Keep what is done so far: close the archive and save its directory
                    bw.Close();
                    this.saveDIR();
                    throw;
                }
                
                if(fi.Length > (this.archiveFiles[indexes[i]].Size*2048))
                {
                    this.getGreatestOffset();
                    
                    data = new byte[br.BaseStream.Length];
                    data = br.ReadBytes(data.Length);

                    curOffset = (this.archiveFiles[this.greatestOffset].Offset * 2048) + (this.archiveFiles[this.greatestOffset].Size * 2048);
                    bw.BaseStream.Position = curOffset;
                    bw.Write(data);


                    j = 0;
                    while(j < data.Length) j += 2048;
                    this.archiveFiles[indexes[i]] = new DIRItem(curOffset / 2048,j / 2048,this.archiveFiles[indexes[i]].Name);
                    
                    curOffset += j;
                    
                    j -= data.Length;
                    data = new byte[j];
                    bw.Write(data);
                    
                    this.getGreatestOffset();
                }
                else
                {
                    j= 0;

                    data = new byte[fi.Length];
                    data = br.ReadBytes(data.Length);
                    while(j < data.Length) j += 2048;
                    bw.BaseStream.Position = archiveFiles[indexes[i]].Offset * 2048;
                    bw.Write(data);
                    data = new byte[j-(data.Length)];
                    bw.Write(data);
                    this.archiveFiles[indexes[i]].Size = (j / 2048);
                }
                

                br.Close();
            }
                                            
            
            bw.Close();
            this.saveDIR();
            
            return true;
        }

        /// <summary>
        /// Rebuilds just the DIR to be a few directory entris shorter
        /// </summary>
        /// <param name="numRemovedItems">Ammount of items removed</param>
        public bool rebuildDIR(int numRemovedItems)
        {
            
            this.decreaseArchiveFiles(numRemovedItems);
            this.saveDIR();
            return true;
        }

        /// <summary>
        /// Moves the Files indexed in 'indexes' onto the end of
        /// the archive
        /// </summary>
        /// <param name="indexes">Indexes of Files/DIRItems to move</param>
        public bool moveFilesToEnd(int[] indexes)
        {
            DIRItem[] temps = new DIRItem[indexes.Length];
            int j = 0,startIndexShift = 0;

            for(j = 0;j<temps.Length;j++)
            {
                temps[j] = this.archiveFiles[indexes[j]];
            }

            for(j=0;j<temps.Length;j++)
            {
                if(j != 0)
                {
                    indexes[j] = indexes[j] - j;
                }

                startIndexShift = indexes[j];
                while(startIndexShift < (this.archiveFiles.Length - 1))
                {
                    this.archiveFiles[startIndexShift] = this.archiveFiles[startIndexShift + 1];
                    startIndexShift++;
                }

                this.archiveFiles[this.archiveFiles.Length - 1] = temps[j];
            }
            
            this.saveDIR();
            
            return true;

        }
     
        /// <summary>
        /// Merges the archive with this archive
        /// </summary>
        /// <param name="archive">Archive to merge with this one</param>
        public bool mergeArchive(IMGArchive archive)
        {
            BinaryReader br = new BinaryReader(File.Open(archive.IMGFile, FileMode.Open ,FileAccess.Read));
            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile, FileMode.Open, FileAccess.Write));
            int index = this.archiveFiles.Length;
            this.getGreatestOffset();
            this.getLowestOffset();
            this.getDIRGap();
            this.increaseArchiveFiles(archive.Files.Length);
            long curOffset = 0, offset = 0, offHolder = 0;

            if(this.greatestOffset == 0 && this.archiveFiles[0] == null)
            {
                curOffset = 8 + (archive.Files.Length * 32);
                while(offset < curOffset)
                {
                    offset += 2048;
                }
            

                offHolder = offset;

                byte[] filler = new byte[offset];
                bw.Write(filler);
            }
            else
            {
                curOffset = (archive.Files.Length * 32);
                //Here lies the dreaded problem of pain, If you write data to the area after the DIR then the archive becomes corrupt
                //so to go around that you must close the file strea, and move the colliding file onto the end
                if(curOffset > this.dirGap)
                {
                    bw.Close();
                    while(curOffset > this.dirGap)
                    {
                        this.moveLowestFile();
                    }

                    bw = new BinaryWriter(File.Open(this.imgFile, FileMode.Open));
                }
                offHolder = (this.archiveFiles[this.greatestOffset].Offset * 2048 + (this.archiveFiles[this.greatestOffset].Size * 2048));
            }

            bw.BaseStream.Position = offHolder;
            byte[] data;

            for(int i = 0;i<archive.Files.Length;i++) 
            {
                
                data = new byte[(archive.Files[i].Size * 2048)];
                br.BaseStream.Seek(archive.Files[i].Offset * 2048,SeekOrigin.Begin);
                data = br.ReadBytes(data.Length);
                bw.Write(data);

                
                this.archiveFiles[index] = new DIRItem(archive.Files[i].Offset, archive.Files[i].Size, archive.Files[i].Name);
                this.archiveFiles[index].Offset = (offHolder/2048);

                offHolder += (this.archiveFiles[index].Size * 2048);
                index++;
            }
            

            br.Close();
            bw.Close();

            this.saveDIR();

            return true;
        }

        /// <summary>
        /// Gets the greatest offset in the archive, and
        /// sets this.greatestOffset accordingly
        /// </summary>
        public void getGreatestOffset()
        {
            this.greatestOffset = 0;
            for(int i = 1;i<this.archiveFiles.Length;i++)
            {
                if(this.archiveFiles[i] == null)
                {
                    return;
                }

                if(this.archiveFiles[this.greatestOffset].Offset < this.archiveFiles[i].Offset)
                {
                    this.greatestOffset = i;
                }
            }
        }
        /// <summary>
        /// Gets the lowest offset in the archive, and
        /// sets lowestOffset accordingly
        /// </summary>
        public void getLowestOffset()
        {
            lowestOffset = 0;
            for(int i = 1;i<this.archiveFiles.Length;i++)
            {
                if(this.archiveFiles[i] == null)
                {
                    return;
                }

                if(this.archiveFiles[this.lowestOffset].Offset > this.archiveFiles[i].Offset)
                {
                    this.lowestOffset = i;
                }
            }                
        }

        /// <summary>
        /// Gets the ammount of bytes which exsist before the first file
        /// in the archive directory
        /// </summary>
        public void getDIRGap()
        {
            long dirLength = (8 + (this.archiveFiles.Length * 32));

            if(this.lowestOffset == 0 && this.archiveFiles.Length == 0)
            {
                this.dirGap = 2048;
            }
            else
            {
                this.dirGap = (this.archiveFiles[this.lowestOffset].Offset * 2048) - dirLength;
            }

        }

          
        /// <summary>
        /// Decreases the size of the archiveFiles array
        /// </summary>
        /// <param name="decrementAmount">By how many do you wish to decrement the array by</param>
        public void decreaseArchiveFiles(int decrementAmount)
        {
            DIRItem[] temp = new DIRItem[this.archiveFiles.Length - decrementAmount];
            int k = 0;

            for(int i =0;i<this.archiveFiles.Length;i++)
            {
                if(!this.archiveFiles[i].Deleted)
                {
                    temp[k] = this.archiveFiles[i];
                    k++;
                }
            }

            this.archiveFiles = temp;
        }
        
        /// <summary>
        /// Increases the directory size by 1
        /// </summary>
        public void increaseArchiveFiles()
        {
            DIRItem[] temp = new DIRItem[this.archiveFiles.Length+1];
            for(int i = 0;i<this.archiveFiles.Length;i++)
            {
                temp[i] = this.archiveFiles[i];
            }

            this.archiveFiles = temp;
        }
        
        /// <summary>
        /// Increases the directory size
        /// </summary>
        /// <param name="increaseAmount">How many spaces to increase by</param>
        public void increaseArchiveFiles(int increaseAmount)
        {
            DIRItem[] temp = new DIRItem[this.archiveFiles.Length+increaseAmount];
            for(int i = 0;i<this.archiveFiles.Length;i++)
            {
                temp[i] = this.archiveFiles[i];
            }

            this.archiveFiles = temp;
        }
       
        
        /// <summary>
        /// Gets the truncated version of the name
        /// </summary>
        /// <param name="originalString">String to truncated</param>
        /// <returns>The truncated version</returns>
        private string getTruncatedName(string originalString)
        {
            string[] tokens = originalString.Split(new char[] {'.'});
            
            //No extension, or one that leaves no room for the name: keep the first 24 characters
            if(tokens.Length == 1 || tokens[tokens.Length -1].Length > 22)
            {
                return originalString.Substring(0,24);
            }

            string truncatedPath = originalString.Substring(0,(23-tokens[tokens.Length -1].Length));
            truncatedPath = truncatedPath + "." + tokens[tokens.Length-1];

            return truncatedPath;

        }
    

        /// <summary>
        /// This is the directory contents
        /// </summary>
        public DIRItem[] Files
        {
            get{return this.archiveFiles;}
        }


        /// <summary>
        /// This is the .IMG file
        /// </summary>
        public string IMGFile
        {
            get{return this.imgFile;}
            set{this.imgFile = value;}
        }

        /// <summary>
        /// This is the Directory File
        /// </summary>
        public string DIRFile
        {
            get{return "";}
            set{}
        }
        
        /// <summary>
        /// These are constructor debug messages        
        /// </summary>
        public string DebugMessages
        {
            get{return this.debugMessages;}
            set{this.debugMessages = value;}
        }

        
        /// <summary>
        /// This is the greatest offset in given archive
        /// </summary>
        public int GreatestOffset
        {
            get{return this.greatestOffset;}
            set{this.greatestOffset = value;}
        }

        /// <summary>
        /// DateTime this file was last written
        /// </summary>
        public DateTime IMGLastWrite
        {
            get{return this.imgLastMod;}
            set{this.imgLastMod = value;}
        }
        /// <summary>
        /// DateTime this file was last written
        /// </summary>
        public DateTime DIRLastWrite
        {
            get{return this.dirLastMod;}
            set{this.dirLastMod = value;}
        }

        /// <summary>
        /// Is this a San Andreas IMG?
        /// This is used to see what type of merging needs to be performed
        /// </summary>
        public bool IsSanIMG
        {
            get{return this.isSanIMG;}
            set{this.isSanIMG = value;}
        }
        
        /// <summary>
        /// This is the .IMG file
        /// </summary>
        private string imgFile;
      
        /// <summary>
        /// Stores regular debug messages
        /// </summary>
        private string debugMessages;
      

        /// <summary>
        /// This is the greatest offset in given archive
        /// </summary>
        private int greatestOffset;
        
        /// <summary>
        /// This is the lowest offset in given archive after greatest
        /// has moved to the end
        /// </summary>
        private int lowestOffset;

        /// <summary>
        /// This is the ammount of gap to issue between the end of the
        /// DIR and the lowest offset after moving the greatest to the end
        /// of the archive
        /// </summary>
        private long dirGap;
      
        /// <summary>
        /// Is this a San Andreas IMG?
        /// This is used to see what type of merging needs to be performed
        /// </summary>
        private bool isSanIMG;
        /// <summary>
        /// DateTime this file was last written
        /// </summary>
        private DateTime imgLastMod;
        /// <summary>
        /// DateTime this file was last written
        /// </summary>
        private DateTime dirLastMod;

        /// <summary>
        /// DIR file contents
        /// </summary>
        private DIRItem[] archiveFiles;
    }
}
