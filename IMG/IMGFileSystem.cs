using System;
using CommonTools;
using System.Windows.Forms;

//! <summary>
///This is the namespace for dealing with GTA structures
///Storage example (using SA "gta3.img"):
///    IMGFileSystem contains
///        IMGFileArchive contains		   
///            IMGFile	  
///</summary>
namespace IMG
{
    /// <summary>
    /// This class represents a gta3.img, generic abstract
    /// </summary>
    public class IMGFileSystem
    {
         
        /// <summary>
        /// Create a new IMGFileSystem with the number of IMGFileArchives
        /// in it, to prevent resizing of the arrays
        /// </summary>
        /// <param name="numberOfArchives">
        ///	The number of archives
        /// </param>
        public IMGFileSystem(int numberOfArchives)
        {
            fileArchives = new IMGFileArchive[numberOfArchives];
         }

        /// <summary>
        /// The archives which contains files
        /// </summary>
        public IMGFileArchive[] FileArchives
        {
            get{return fileArchives;}
        }



        /// <summary>
        /// The archives which contains files
        /// </summary>
        private IMGFileArchive[] fileArchives;
     
    }   
    


    /// <summary>
    /// This class represents an item within the *.DIR file
    /// </summary>
    public class DIRItem
    {
        /// <summary>
        /// Constructor takes offset in 2048 bytes, and size also in 2048 bytes,
        /// and takes a file name of that item
        /// </summary>
        /// <param name="offset">Offset which file starts in *.IMG</param>
        /// <param name="size">Size in *.IMG</param>
        /// <param name="name">Name of item</param>
        public DIRItem(long offset, long size, string name)
        {
            this.name = name;
            this.lowerName = name.ToLower();
            this.offset = offset;
            this.size  = size;
            
        }

       

        /// <summary>
        /// This is the name of this item
        /// </summary>
        public String Name
        {
            get{return name;}
            set{
                name = value;
                lowerName = name.ToLower();
                }
        }
        /// <summary>
        /// This is the ToLower variant of Name
        /// </summary>
        public String LowerCaseName
        {
            get{return lowerName;}
            set{lowerName = value;}
        }

        /// <summary>
        /// This is the offset in terms of *.IMG for which this
        /// item starts
        /// </summary>
        public long Offset
        {
            get{return offset;}
            set{offset = value;}
        }

        /// <summary>
        /// This is the ammount of 2048 byte blocks that this file takes up
        /// </summary>
        public long Size
        {
            get{return size;}
            set{size = value;}
        }

        /// <summary>
        /// Can be set to true in order to not display the DIRItem.
        /// </summary>
        public bool Deleted
        {
            get{return deleted;}
            set{deleted = value;}
        }

        
        /// <summary>
        /// This is the name of this item in its normal case
        /// </summary>
        private string name;
        /// <summary>
        /// This is the name of this item in its lower case
        /// </summary>
        private string lowerName;

        /// <summary>
        /// This is the offset in terms of *.IMG for which this
        /// item starts
        /// </summary>
        private long offset;

        /// <summary>
        /// This is the ammount of 2048 byte blocks that this file takes up.
        /// </summary>
        private long size;

        /// <summary>
        /// Can be set to true in order to not display the DIRItem.
        /// </summary>
        private bool deleted;

    }


    /// <summary>
    /// This class represents an archive
    /// </summary>
    public class IMGFileArchive
    {
        /// <summary>
        /// Creates a new instance of the IMGFileArchive, and
        /// takes the number of files to create the array with preallocated
        /// indexes
        /// </summary>
        /// <param name="numFiles">Ammount of files in the IMGFileArchive so that array
        /// can be allocated</param>
        public IMGFileArchive(int numFiles)
        {
            files = new IMGFile[numFiles];
            for(int i = 0;i<files.Length;i++)
            {
                files[i] = new IMGFile();
            }

        }


        /// <summary>
        /// These are the files in this IMGArchive
        /// </summary>
        public IMGFile[] Files
        {
            get{return files;}
        }


        /// <summary>
        /// These are the files in this IMGArchive
        /// </summary>
        private IMGFile[] files;





    }

    
    /// <summary>
    /// This class represents a file, and has extra fields to associate 
    /// this file with a model and texture
    /// </summary>
    public class IMGFile
    {
        /// <summary>
        /// TXD of a file if it contains one and it's been loaded
        /// </summary>
        public TXD.TXDArchive TextureFile
        {
            get{return txdArchive;}
            set{txdArchive = value;}
        }


        /// <summary>
        /// DFF of a file if it contains one and it's been loaded
        /// </summary>
        public DFF.DFFModel ModelFile
        {
            get{return dffModel;}
            set{dffModel = value;}
        }
        

        /// <summary>
        /// Is a model loaded?
        /// </summary>
        public bool ModelLoaded
        {
            get{return modelLoaded;}
            set{modelLoaded = value;}
        }

        /// <summary>
        /// Is a texture loaded?
        /// </summary>
        public bool TextureLoaded
        {
            get{return txdLoaded;}
            set{txdLoaded = value;}
        }


        /// <summary>
        /// TXD of a file if it contains one and it's been loaded
        /// </summary>
        private TXD.TXDArchive txdArchive;
        
        /// <summary>
        /// DFF of a file if it contains one and it's been loaded
        /// </summary>
        private DFF.DFFModel dffModel;   
        
        /// <summary>
        /// True if textureFile has textures in it
        /// </summary>
        bool txdLoaded;

        /// <summary>
        /// True if modelFile has a model in it
        /// </summary>
        bool modelLoaded;
    }


    /// <summary>
    /// This class is a IMG factory, it knows how to create the specified type
    /// of archive
    /// </summary>
    public class IMGFactory
    {
        /// <summary>
        /// This methods creates an archive of the specifed type
        /// </summary>
        /// <param name="gameType">0 or 1 for a *.DIR/*.IMG pair, 2 for a version 2.0 archive</param>
        /// <param name="file">The IMG file to open</param>
        /// <returns>An IMGArchive object</returns>
        public IMGArchive createArchive(int gameType, String file)
        {

            switch(gameType)
            {
                case 0:
                    return new VCArchive(file);
                case 1:
                    return new VCArchive(file);
                case 2:
                    return new SAArchive(file);
                default:
                    return null;
            }
        }

    }


    public class IMGSystem
    {
        /// <summary>
        /// These are the IMGArchives present in this system
        /// </summary>
        public IMGArchive[] imgArchives;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="numberOfArchives">Number of archives</param>
        public IMGSystem(int numberOfArchives)
        {
            imgArchives = new IMGArchive[numberOfArchives];
        }

    }
}
