using System;
using System.IO;
using CommonTools;
using System.Windows.Forms;

namespace IMG
{
    class VCArchive : IMGArchive
    {

        CommonTools.CommonTools commonTools = new CommonTools.CommonTools();



        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="file">File to set the *.DIR and *.IMG</param>
        public VCArchive(string file)
        {
            
            this.imgFile = file.Trim();
            dirFile = this.getDIRFromIMG(file);
            
            if(dirFile != null)
            {
                
                this.loadDIR();
            }
            else
            {
                debugMessages = "Unable to read archive, no dir file";
            }

        }


        /// <summary>
        /// Loads the dir of this archive into memory
        /// </summary>
        public  void loadDIR()
        {
            BinaryReader br = new BinaryReader(File.Open(this.dirFile, FileMode.Open ,FileAccess.Read));


            long numFiles = br.BaseStream.Length/32;

            this.archiveFiles = new DIRItem[numFiles];
            
            for(int i = 0;i<numFiles;i++)
            {
                this.archiveFiles[i] = new DIRItem(br.ReadInt32(), br.ReadInt32(), this.commonTools.getNullTerminatedString(this.commonTools.getStringFromBytes(br.ReadBytes(24))));
            }
            
            this.dirLastMod = File.GetLastWriteTime(this.dirFile);
            this.imgLastMod = File.GetLastWriteTime(this.imgFile);

            br.Close();
        }


        /// <summary>
        /// Saves the dir in this archive to disc
        /// </summary>
        /// <returns>true if saves ok</returns>
        public bool saveDIR()
        {
            BinaryWriter bw = new BinaryWriter(File.Create(this.dirFile));

            for(int i = 0;i<this.archiveFiles.Length;i++)
            {
                if(!this.archiveFiles[i].Deleted)
                {
                    bw.Write(Convert.ToInt32(this.archiveFiles[i].Offset));
                    bw.Write(Convert.ToInt32(this.archiveFiles[i].Size));
                    bw.Write(this.commonTools.getCharArray(this.commonTools.getNullPaddedString(this.archiveFiles[i].Name,24)));
                }
            }

            bw.Close();

            return true;
        }

        /// <summary>
        /// Rebuilds the archive so that the files aren't fragmented and
        /// allows us to grow archives that other programs can't
        /// </summary>
        /// <returns>True if rebuild went ok</returns>
        public bool rebuild(ToolStripProgressBar pb)
        {
          
            BinaryReader br = new BinaryReader(File.Open(this.imgFile,FileMode.Open));
            BinaryWriter bw1 = new BinaryWriter(File.Create(this.dirFile + ".tmp"));
            BinaryWriter bw = new BinaryWriter(File.Create(this.imgFile + ".tmp"));

            long fileSize = 0;

            pb.Maximum = this.archiveFiles.Length;

            for(int i=0;i<this.archiveFiles.Length;i++)
            {
                pb.Value = i;

                bw1.Write(Convert.ToInt32(fileSize));
                bw1.Write(Convert.ToInt32(this.archiveFiles[i].Size));
                bw1.Write(this.commonTools.getCharArray(this.commonTools.getNullPaddedString(this.archiveFiles[i].Name,24)));
                fileSize += this.archiveFiles[i].Size;
                
                byte[] file = new byte[(this.archiveFiles[i].Size * 2048)];
                br.BaseStream.Position =  this.archiveFiles[i].Offset * 2048;
                file = br.ReadBytes(file.Length);
                bw.Write(file);
            }
            bw1.Close();
            bw.Close();
            br.Close();

            File.Delete(this.imgFile);
            File.Delete(this.dirFile);
            File.Move(this.imgFile + ".tmp",this.imgFile);
            File.Move(this.dirFile + ".tmp",this.dirFile);
            loadDIR();
            this.getGreatestOffset();
            return true;
        }


        public bool replaceFiles(int[] indexes,string[] files)
        {
            FileInfo fi;
            long j =0, offset = 0;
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
                    offset = (this.archiveFiles[this.greatestOffset].Offset * 2048) + (this.archiveFiles[this.greatestOffset].Size * 2048);
                    bw.BaseStream.Position = offset;

                    j = 0;

                    data = new byte[fi.Length];
                    data = br.ReadBytes(data.Length);
                    while(j < data.Length) j += 2048;
                    bw.Write(data);
                    data = new byte[j-(data.Length)];
                    bw.Write(data);
                    this.archiveFiles[indexes[i]].Size = (j / 2048);
                    this.archiveFiles[indexes[i]].Offset = (offset / 2048);
                    
                }
                else
                {
                    j = 0;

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
                if(j!=0)
                {
                    indexes[j] = indexes[j] - j;
                }

                startIndexShift = indexes[j];
                while(startIndexShift < (this.archiveFiles.Length - 1))
                {
                    this.archiveFiles[startIndexShift] = this.archiveFiles[startIndexShift+1];
                    startIndexShift++;
                }

                this.archiveFiles[this.archiveFiles.Length-1] = temps[j];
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
            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile, FileMode.Open ,FileAccess.Write));

            int index = this.archiveFiles.Length;
            this.getGreatestOffset();
            this.increaseArchiveFiles(archive.Files.Length);
            long offset = 0;

            if(this.archiveFiles[this.greatestOffset] != null)
            {
                offset = this.archiveFiles[this.greatestOffset].Offset + this.archiveFiles[this.greatestOffset].Size;
            }
            bw.BaseStream.Position = offset * 2048;

            for(int i = 0;i<archive.Files.Length;i++) 
            {
                
                byte[] data = new byte[(archive.Files[i].Size * 2048)];
                br.BaseStream.Seek(archive.Files[i].Offset * 2048,SeekOrigin.Begin);
                data = br.ReadBytes(data.Length);

                bw.Write(data);

                this.archiveFiles[index] = new DIRItem(archive.Files[i].Offset, archive.Files[i].Size, archive.Files[i].Name);
                this.archiveFiles[index].Offset = offset;
                offset += this.archiveFiles[index].Size;
                index++;
            }

            br.Close();
            bw.Close();

            this.saveDIR();

            return true;
        }

        /// <summary>
        /// Gets the DIR file given a valid IMG file name
        /// </summary>
        /// <param name="IMGFile">IMG file to find the DIR of</param>
        /// <returns>The DIR file matching the IMG file or null</returns>
        private string getDIRFromIMG(string IMGFile)
        {
            IMGFile = IMGFile.Trim();

            if(IMGFile.EndsWith(".img"))
            {
                IMGFile = IMGFile.Substring(0,IMGFile.Length - 4) + ".dir";
                if(this.commonTools.doesFileExsist(IMGFile))
                {
                    return IMGFile;
                }
            }
            
            return null;
            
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

            int firstNewIndex = this.archiveFiles.Length;
            this.increaseArchiveFiles(files.Length);
            BinaryWriter bw = new BinaryWriter(File.Open(this.imgFile,FileMode.Open));
            BinaryReader br;
            long offset = 0, fileSize = 0, size = 0;
            byte[] data;
            string truncatedPath = "";

            if(this.archiveFiles.Length == 1 && this.archiveFiles[0] == null || this.greatestOffset == 0 && this.archiveFiles[0] == null)
            {
                offset = 0;
            }
            else
            {
                offset = (this.archiveFiles[this.greatestOffset].Offset * 2048) + (this.archiveFiles[this.greatestOffset].Size * 2048);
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
                
                size = 0;
                bw.BaseStream.Position = offset;
                    
                data = new byte[br.BaseStream.Length];
                data = br.ReadBytes(data.Length);

                bw.Write(data);

                fileSize = 0;
                while(fileSize < data.Length)
                {
                    fileSize += 2048;
                    size++;
                }

                fileSize -= data.Length;
                data = new byte[fileSize];
                bw.Write(data);
                
                
                truncatedPath = this.commonTools.getLastSection(files[i],'\\');                                
                
                if(truncatedPath.Length > 24) truncatedPath = this.getTruncatedName(truncatedPath);            

                this.archiveFiles[firstNewIndex + i] = new DIRItem((offset/2048),size,truncatedPath);
             
                offset += (size * 2048);
                br.Close();
                

            }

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
                if(this.archiveFiles[this.greatestOffset].Offset < this.archiveFiles[i].Offset)
                {
                    this.greatestOffset = i;
                }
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
            get{return this.dirFile;}
            set{this.dirFile = value;}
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
        /// This is the .DIR file
        /// </summary>
        private string dirFile;
      
        /// <summary>
        /// Stores regular debug messages
        /// </summary>
        private string debugMessages;
      

        /// <summary>
        /// This is the greatest offset in given archive
        /// </summary>
        private int greatestOffset;
        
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
