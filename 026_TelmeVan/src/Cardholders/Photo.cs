/*
 * Maps rows of the dbo.Photo table through LINQ to SQL and supplies static helpers that read,
 * write, rebuild and delete cardholder photos. A row is identified by cardholder ID, photo type,
 * and the table and column of the source image, and most reads and writes filter on all four.
 * Images arrive as LEADTOOLS RasterImage objects or raw bytes and leave as System.Drawing images
 * or byte arrays. UpdateThumbnail deletes the old thumbnail rows, finds whether the source column
 * holds blobs or file names, loads each source image that way, shrinks it and inserts one new
 * thumbnail row per cardholder. Many helpers open their own connection from the application
 * settings, while some overloads take a caller's connection or data context.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Extensions;
using TelmeVan.Premisys;
using Leadtools;
using Leadtools.Codecs;

using sys = System.Drawing;

namespace TelmeVan.Cardholders
{
    /// <summary>
    /// LINQ to SQL entity for one stored photo; the property setters raise change events so a
    /// DataContext can track edits and write only changed rows on SubmitChanges.
    /// </summary>
    [Table(Name = "dbo.Photo")]
    public class Photo : INotifyPropertyChanging, INotifyPropertyChanged
    {
        #region Variables
        /// <summary>
        /// Identity value assigned by the database; zero on a new instance until it is inserted.
        /// </summary>
        private long _PhotoId;

        private int _PhotoTypeId;

        private Binary _PhotoData;

        private long _Cardholder_ID;

        /// <summary>
        /// Names the cardholder table the photo was taken from, stored in each row alongside the
        /// column name.
        /// </summary>
        private string _TableName;
        //Hides current implementation of one table per cardholder type from the program
        private string _ColumnName;

        /// <summary>
        /// One shared instance is reused for every PropertyChanging event, with an empty property
        /// name, because the changing event here never reports which property is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        #endregion

        #region Constructors
        public Photo()
        {
        }
        #endregion

        #region Properties
        /// <summary>
        /// IsDbGenerated with AutoSync.OnInsert makes LINQ to SQL read the new identity back into
        /// this property after the insert is submitted.
        /// </summary>
        [Column(Storage = "_PhotoId", AutoSync = AutoSync.OnInsert, DbType = "BigInt NOT NULL IDENTITY", IsPrimaryKey = true, IsDbGenerated = true)]
        public long PhotoId
        {
            get
            {
                return this._PhotoId;
            }
            set
            {
                // Events fire only on a real change; PropertyChanging is raised before the
                // assignment so a tracking DataContext can keep the original value before it is
                // overwritten.
                if ((this._PhotoId != value))
                {
                    this.SendPropertyChanging();
                    this._PhotoId = value;
                    this.SendPropertyChanged("PhotoId");
                }
            }
        }

        [Column(Storage = "_PhotoTypeId", DbType = "Int NOT NULL")]
        public int PhotoTypeId
        {
            get
            {
                return this._PhotoTypeId;
            }
            set
            {
                if ((this._PhotoTypeId != value))
                {
                    this.SendPropertyChanging();
                    this._PhotoTypeId = value;
                    this.SendPropertyChanged("PhotoTypeId");
                }
            }
        }

        /// <summary>
        /// UpdateCheck.Never keeps the image column out of the optimistic concurrency check, so
        /// updates do not compare the stored image bytes.
        /// </summary>
        [Column(Storage = "_PhotoData", DbType = "Image", UpdateCheck = UpdateCheck.Never)]
        public Binary PhotoData
        {
            get
            {
                return this._PhotoData;
            }
            set
            {
                // Binary overloads the equality operators to compare contents, so assigning an
                // equal byte sequence raises no events.
                if ((this._PhotoData != value))
                {
                    this.SendPropertyChanging();
                    this._PhotoData = value;
                    this.SendPropertyChanged("PhotoData");
                }
            }
        }

        [Column(Storage = "_Cardholder_ID", DbType = "BigInt NOT NULL")]
        public long Cardholder_ID
        {
            get
            {
                return this._Cardholder_ID;
            }
            set
            {
                if ((this._Cardholder_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Cardholder_ID = value;
                    this.SendPropertyChanged("Cardholder_ID");
                }
            }
        }

        [Column(Storage = "_TableName", DbType = "NVarChar(255)")]
        public string TableName
        {
            get
            {
                return this._TableName;
            }
            set
            {
                if ((this._TableName != value))
                {
                    this.SendPropertyChanging();
                    this._TableName = value;
                    this.SendPropertyChanged("TableName");
                }
            }
        }

        [Column(Storage = "_ColumnName", DbType = "NVarChar(255)")]
        public string ColumnName
        {
            get
            {
                return this._ColumnName;
            }
            set
            {
                if ((this._ColumnName != value))
                {
                    this.SendPropertyChanging();
                    this._ColumnName = value;
                    this.SendPropertyChanged("ColumnName");
                }
            }
        }
        #endregion

        #region INotifyPropertyChanged
        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised before a property value changes; protected virtual so a subclass can change how
        /// the notification is sent.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        /// <summary>
        /// Raised after a property value changes, carrying the name of the property that changed.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion

        #region Extenders
        /// <summary>
        /// Builds a connection from the settings and hands it to the overload below; the connection
        /// is disposed when that call returns.
        /// </summary>
        public static void InsertDefaultImage(long cardholderId, int photoTypeId, string tableName, string columnName)
        {
            using(SqlConnection sqlCon = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
            {
                InsertDefaultImage(sqlCon,cardholderId,photoTypeId,tableName,columnName);
            }
        }

        /// <summary>
        /// Leaves the cardholder with a row of the given type whose PhotoData is null: existing
        /// rows are cleared, otherwise a new row is inserted. Nothing runs unless ConfirmConnection
        /// returns true.
        /// </summary>
        public static void InsertDefaultImage(SqlConnection db, long cardholderId, int photoTypeId, string tableName, string columnName)
        {            
            if(db.ConfirmConnection())
            {
                // Return a value indicating whether the there is any existing image for the cardholder.
        
                bool imageExists = false;
                // See if the cardholderID we've received is already in the Photo table.
                using (SqlCommand photoCommand = new SqlCommand("SELECT Count(Cardholder_Id) FROM Photo WHERE Cardholder_ID = @cardholderId AND PhotoTypeId=@photoTypeId", db))
                {
                    photoCommand.Parameters.AddWithValue("@cardholderId", cardholderId);
                    photoCommand.Parameters.AddWithValue("@photoTypeId", photoTypeId);
                    // The count is compared as text against "0"; a count of 2 gives "2", so
                    // imageExists becomes true, while a count of 0 keeps it false.
                    if (photoCommand.ExecuteScalar().ToString() != 0.ToString())
                    {
                        imageExists = true;
                    }
                }

                string photoInsert = string.Empty;

                using(SqlCommand photoCommand = new SqlCommand())
                {
                    // Use the given connection.
                    photoCommand.Connection = db;

                    // If the cardholder already has a thumbnail, update the row with null photo and the thumbnail type.
                    if (imageExists)
                    {
                        // Clears every row for this cardholder and type regardless of table and
                        // column, and leaves their TableName and ColumnName as they were.
                        photoInsert = "UPDATE Photo Set PhotoData = null WHERE Cardholder_ID = @cardholderId AND PhotoTypeId = @photoTypeId";
                    }
                    else
                    {
                        // build the insert query with the correct defaults
                        photoInsert = "INSERT INTO Photo (PhotoTypeId,PhotoData,Cardholder_ID,TableName,ColumnName) " +
                                      "VALUES (@photoTypeId,null,@cardholderId,@tableName,@columnName)";
                    }

                    // Make the insert or update command.
                    photoCommand.CommandText = photoInsert;
                    // Both the update and the insert use these two parameters; the table and
                    // column parameters are only needed by the insert text.
                    photoCommand.Parameters.AddWithValue("@photoTypeId", photoTypeId);
                    photoCommand.Parameters.AddWithValue("@cardholderId", cardholderId);

                    // Add the table and column for an insert.
                    if (!imageExists)
                    {
                        // The insert stores whatever table and column names the caller gave,
                        // including null.
                        photoCommand.Parameters.AddWithValue("@tableName", tableName);
                        photoCommand.Parameters.AddWithValue("@columnName", columnName);
                    }

                    // Run the command.
                    photoCommand.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Uses the caller's data context and returns the PhotoData of the first row matching all
        /// four keys, or null when no row matches or the matching row holds null.
        /// </summary>
        public static byte[] RetrieveImageBytes(CardholdersDataContext db,long cardholderId, string tableName, string columnName, PhotoType photoType)
        {
            byte[] imageBytes = null;

            var bytes = (from photo in db.Photos
                         where photo.Cardholder_ID == cardholderId
                         where photo.TableName == tableName
                         where photo.ColumnName == columnName
                         where photo.PhotoTypeId == (int)photoType
                         select photo.PhotoData).FirstOrDefault();
            
            if(bytes != null)
            {
                // Binary.ToArray returns the bytes as a plain array for callers that do not use
                // System.Data.Linq.
                imageBytes = bytes.ToArray();
            }

            return imageBytes;
        }

        /// <summary>
        /// Returns null when there are no stored bytes or when decoding throws, since the catch
        /// below leaves sysImage unset.
        /// </summary>
        public static sys.Image RetrieveImage(long cardholderId, string tableName, string columnName, PhotoType photoType)
        {
            sys.Image sysImage = null;

            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                byte[] imageBytes = RetrieveImageBytes(db, cardholderId, tableName, columnName, photoType);

                if(imageBytes != null)
                {
                    try
                    {
                        byte[] imageBack = imageBytes.ToArray();

                        // The stream stays undisposed here; System.Drawing needs the source stream
                        // of an image made by FromStream to stay open while the image is in use.
                        MemoryStream ms = new MemoryStream(imageBack);
                        sysImage = sys.Image.FromStream(ms);
                    }
                    catch(Exception)
                    {}                    
                }
            }

            return sysImage;
        }

        /// <summary>
        /// The table and field that thumbnails belong to come from Thumbnail.Read, so callers
        /// supply only the cardholder ID.
        /// </summary>
        public static byte[] RetrieveThumbnailBytes(long cardholderId)
        {
            byte[] imageBytes = null;
            Thumbnail thumbnail = Thumbnail.Read();
            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                imageBytes = RetrieveImageBytes(db, cardholderId, thumbnail.TableName, thumbnail.FieldName, PhotoType.Thumbnail);
            }
            return imageBytes;
        }

        /// <summary>
        /// Scales the image down only when its size is larger than maxSize, then serializes it with
        /// ToBuffer; a null source is passed through as null bytes and saved as a row with null
        /// PhotoData.
        /// </summary>
        public static void SaveImage(long cardholderId, RasterImage sourceImage, string tableName, string columnName, PhotoType photoType, sys.Size maxSize)
        {
            RasterImage imageToSave = sourceImage;
            byte[] photoData = null;
            if(sourceImage != null)
            {
                if (sourceImage.ImageSize.ConvertSize().IsLargerThan(maxSize))
                {
                    imageToSave = sourceImage.ScaleToFit(maxSize);
                }

                photoData = imageToSave.ToBuffer();
            }

            SaveRawImage(cardholderId, photoData, tableName, columnName, photoType);
        }

        /// <summary>
        /// Stores the bytes exactly as given, with no size check or re-encoding.
        /// </summary>
        public static void SaveDotNetImage(long cardholderId, byte[] sourceImage, string tableName, string columnName, PhotoType photoType)
        {
            SaveRawImage(cardholderId, sourceImage, tableName, columnName, photoType);
        }

        //  no image resizing is done - checking must happen prior to calling this.
        private static void SaveRawImage(long cardholderId, byte[] sourceImage, string tableName, string columnName, PhotoType photoType)
        {
            // Inserts a row when none matches all four keys, otherwise overwrites the PhotoData of
            // the first matching row; one SubmitChanges writes either change.
            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                var query = from photo in db.Photos
                            where photo.Cardholder_ID == cardholderId
                            where photo.TableName == tableName
                            where photo.ColumnName == columnName
                            where photo.PhotoTypeId == (int)photoType
                            select photo;
                    
                Photo result = query.FirstOrDefault();

                // if photo is new, insert into the database
                if (result == null)
                {
                    // Both branches insert a row with the same keys; when sourceImage is null the
                    // new row holds null PhotoData.
                    if( sourceImage != null )
                    {
                        // The byte array converts implicitly to Binary when assigned to PhotoData.
                        db.Photos.InsertOnSubmit(new Photo
                        {
                            Cardholder_ID = cardholderId,
                            TableName = tableName,
                            ColumnName = columnName,
                            PhotoTypeId = (int)photoType,
                            PhotoData = sourceImage
                        });
                    }
                    else
                    {
                        db.Photos.InsertOnSubmit(new Photo
                        {
                            Cardholder_ID = cardholderId,
                            TableName = tableName,
                            ColumnName = columnName,
                            PhotoTypeId = (int)photoType,
                            PhotoData = null
                        });                        
                    }
                }
                else    //  photo already exists - update
                {
                    // An existing row is updated in place, so its PhotoId is kept; a null source
                    // clears the stored image rather than deleting the row.
                    if(sourceImage != null)
                    {
                        result.PhotoData = sourceImage;
                    }
                    else
                    {
                        result.PhotoData = null;
                    }
                }

                // For an insert, AutoSync copies the new identity into the inserted entity's
                // PhotoId after this call.
                db.SubmitChanges();
            }
        }

        /// <summary>
        /// Convenience overload that packs separate width and height limits into a Size.
        /// </summary>
        public static void SaveImage(long cardholderId, RasterImage sourceImage, string tableName, string columnName, PhotoType photoType, int maxwidth, int maxHeight)
        {
            SaveImage(cardholderId, sourceImage, tableName, columnName, photoType, new sys.Size(maxwidth, maxHeight));
        }

        /// <summary>
        /// Reads the image blob straight from the cardholder's own source table and decodes it with
        /// LEADTOOLS; returns null when there is no row, the value is DBNull or empty, or loading
        /// throws.
        /// </summary>
        private static RasterImage RetrieveImageFromDatabase(long cardholderId, string tableName, string columnName)
        {
            RasterImage img = null;
            // Table and column names cannot be sent as SQL parameters, so they are formatted into
            // the text inside square brackets after escaping, while the cardholder ID stays a
            // parameter.
            string query = "SELECT [{0}] FROM [{1}] WHERE Cardholder_ID = @cardholderId";
            query = string.Format(query, EscapeIdentifier(columnName), EscapeIdentifier(tableName));

            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@cardholderId", cardholderId);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Only the first returned row is used; the length check casts the value to
                        // byte[], so it expects a binary column.
                        if (reader.Read() &&
                            reader[columnName] != DBNull.Value &&
                            ((byte[])reader[columnName]).Length > 0)
                        {
                            // Ordinal 0 is the single column named in the SELECT.
                            byte[] buffer = reader.GetSqlBytes(0).Value;
                            MemoryStream memstream = new MemoryStream(buffer);
                            try
                            {
                                using (RasterCodecs codecs = new RasterCodecs())
                                {
                                    codecs.ThrowExceptionsOnInvalidImages = false;
                                    img = codecs.Load(memstream);
                                }
                            }
                            catch
                            { }
                        }
                    }
                }
            }
            return img;
        }

        /// <summary>
        /// Reads a file name from the cardholder's source column, then loads that file from the
        /// directory of the Fileshare named "Photo" in the system database; returns null when any
        /// step finds nothing or loading throws.
        /// </summary>
        private static RasterImage RetrieveImageFromFile(long cardholderId, string tableName, string columnName)
        {
            RasterImage img = null;

            //  read the file name from the database
            string filename = string.Empty;
            string query = "SELECT [{0}] FROM [{1}] WHERE Cardholder_ID = @cardholderId";
            query = string.Format(query, EscapeIdentifier(columnName), EscapeIdentifier(tableName));
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand(query, conn))
                {
                    cmd.Parameters.AddWithValue("@cardholderId", cardholderId);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // An empty or null file name leaves filename as string.Empty.
                        if (reader.Read() &&
                            reader[columnName] != DBNull.Value &&
                            ((string)reader[columnName]).Length > 0)
                        {
                            filename = reader.GetString(0);
                        }

                        reader.Close();
                        reader.Dispose();

                    }
                }
            }

            //  load the photo from the file system
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // The photo directory is looked up by the fixed name "Photo"; without such a
                // Fileshare row nothing is loaded.
                Fileshare photoFileshare = (from fileshare in db.Fileshares
                                            where fileshare.Name == "Photo"
                                            select fileshare).FirstOrDefault();


                if (photoFileshare != null)
                {
                    // With an empty filename Path.Combine returns just the directory, and
                    // File.Exists is false for a directory, so no load is tried.
                    string fullPath = Path.Combine(photoFileshare.Directory, filename);

                    if (File.Exists(fullPath))
                    {
                        try
                        {
                            using (RasterCodecs codecs = new RasterCodecs())
                            {
                                codecs.ThrowExceptionsOnInvalidImages = false;
                                img = codecs.Load(fullPath);
                            }
                        }
                        catch
                        { }
                    }
                }
            }

            return img;
        }

        /// <summary>
        /// Doubles each closing bracket so the name stays inside a [..] quoted identifier; for
        /// example a]b becomes a]]b, giving [a]]b]. Null is returned unchanged.
        /// </summary>
        private static string EscapeIdentifier(string name)
        {
            return name == null ? null : name.Replace("]", "]]");
        }

        /// <summary>
        /// Tells UpdateThumbnail how a source column holds its images: Blob for image data in the
        /// column, Fileshare for a file name, Unknown when neither is recognised.
        /// </summary>
        private enum StorageMode
        {
            Blob,
            Fileshare,
            Unknown
        }

        /// <summary>
        /// Asks the sp_columns system procedure for the column's metadata and maps its TYPE_NAME to
        /// a StorageMode; with no rows or another type the result stays Unknown.
        /// </summary>
        private static StorageMode GetStorageMode(string tableName, string columnName)
        {
            StorageMode mode = StorageMode.Unknown;

            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
            {
                conn.Open();
                using (SqlCommand cmd = new SqlCommand("sp_columns", conn) { CommandType = CommandType.StoredProcedure })
                {
                    cmd.Parameters.AddWithValue("@table_name", tableName);
                    cmd.Parameters.AddWithValue("@column_name", columnName);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while(reader.Read())
                        {
                            //  image columns hold blobs, text columns hold file names
                            int typeNameOrdinal = reader.GetOrdinal("TYPE_NAME");
                            // If several rows come back, every recognised type overwrites mode, so
                            // the last recognised row decides.
                            switch (reader.GetString(typeNameOrdinal))
                            {
                                case "image":
                                    mode = StorageMode.Blob;
                                    break;
                                case "varchar":
                                case "nvarchar":
                                mode = StorageMode.Fileshare;
                                    break;
                            }
                        }

                        reader.Close();
                        reader.Dispose();
                    }
                }
            }
            return mode;
        }

        /// <summary>
        /// Default thumbnail bounds are 48 by 48 pixels.
        /// </summary>
        public static RasterImage CreateThumbnail(RasterImage sourceImage)
        {
            return CreateThumbnail(sourceImage, new sys.Size(48, 48));
        }

        public static RasterImage CreateThumbnail(RasterImage sourceImage, sys.Size maxSize)
        {
            // The target image takes its size from maxSize and copies the source's bits per pixel,
            // byte order, view perspective and palette so the scaled pixels match the source
            // format.
            RasterImage child = new RasterImage(RasterMemoryFlags.Conventional, maxSize.Width, maxSize.Height, sourceImage.BitsPerPixel, sourceImage.Order, sourceImage.ViewPerspective, sourceImage.GetPalette(), IntPtr.Zero, 0);
            // White is passed as the fill colour for the fitted result.
            return sourceImage.ScaleToFit(child, true, true, sys.Color.White);
        }

        /// <summary>
        /// Returns one entry per cardholder that has a matching row; IDs with no row are absent,
        /// rows with null data map to null, and for duplicate rows the first one read is kept.
        /// </summary>
        public static Dictionary<long, sys.Image> RetrieveAll(List<long> cardholderIds, string tableName, string columnName, PhotoType photoType)
        {
            Dictionary<long, sys.Image> results = new Dictionary<long, sys.Image>();
            // store the cardholders in a dictionary (cardholderNumber, thumbnail)
            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                // Contains on the ID list becomes an IN list in the generated SQL, so all
                // cardholders are fetched in one query.
                var q = (from photo in db.Photos
                         where photo.ColumnName == columnName
                         where photo.TableName == tableName
                         where photo.PhotoTypeId == (int)photoType
                         where cardholderIds.Contains(photo.Cardholder_ID)
                         select new { cardholderID = photo.Cardholder_ID, image = photo.PhotoData });

                foreach (var photo in q)
                {
                    if (photo.image == null)
                    {
                        if(!results.ContainsKey(photo.cardholderID))
                        {
                            results.Add(photo.cardholderID, null);
                        }
                    }
                    else
                    {
                        byte[] imageBack = photo.image.ToArray();

                        MemoryStream ms = new MemoryStream(imageBack);
                        // Unlike RetrieveImage, a decode failure here is not caught and propagates
                        // to the caller.
                        sys.Image thumbnail = sys.Image.FromStream(ms);
                        if(!results.ContainsKey(photo.cardholderID))
                        {
                            results.Add(photo.cardholderID, thumbnail);
                        }                        
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Rebuilds the thumbnail rows for the given cardholders from their source images at
        /// newSize, advancing the optional progress bar once per cardholder.
        /// </summary>
        public static void UpdateThumbnail(List<long> cardholderIds, string tableName, string columnName, sys.Size newSize, ProgressBar  progressBar)
        {
            using (CardholdersDataContext db = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                // Open a transaction
                db.Connection.Open();
                // The transaction on the context's connection groups the deletes and inserts
                // below; an exception before the commit leaves them uncommitted when the
                // connection is disposed.
                db.Transaction = db.Connection.BeginTransaction();

                var q = (from photo in db.Photos
                         where photo.ColumnName == columnName
                         where photo.TableName == tableName
                         where photo.PhotoTypeId == (int)PhotoType.Thumbnail
                         where cardholderIds.Contains(photo.Cardholder_ID)
                         select photo).ToList();

                // Delete any existing thumbnails
                db.Photos.DeleteAllOnSubmit(q);
                // The old thumbnails are deleted and submitted first, so the rows inserted below
                // do not sit beside them.
                db.SubmitChanges();

                // The storage mode is found once and applies to every cardholder in the list.
                StorageMode mode = GetStorageMode(tableName, columnName);

                foreach (long cardholderId in cardholderIds)
                {
                    // With StorageMode.Unknown neither branch runs, so img stays null.
                    RasterImage img = null;

                    // retrieve image from database
                    if (mode == StorageMode.Blob)
                    {
                        img = RetrieveImageFromDatabase(cardholderId, tableName, columnName);
                    }
                    else if (mode == StorageMode.Fileshare)
                    {
                        img = RetrieveImageFromFile(cardholderId, tableName, columnName);
                    }

                    // Every cardholder gets a new thumbnail row; when no source image could be
                    // loaded its PhotoData is null.
                    Binary result = null;
                    if (img != null)
                    {
                        RasterImage tn = CreateThumbnail(img, newSize);
                        result = (Binary)tn.ToBuffer();
                    }


                    Photo newThumbnail = new Photo()
                    {
                        Cardholder_ID = cardholderId,
                        ColumnName = columnName,
                        TableName = tableName,
                        PhotoTypeId = (int)PhotoType.Thumbnail,
                        PhotoData = result
                    };

                    db.Photos.InsertOnSubmit(newThumbnail);
                    // Submitting per cardholder writes each row as it is made, all within the open
                    // transaction.
                    db.SubmitChanges();

                    // Advances at most to Maximum; Refresh and DoEvents let the form repaint while
                    // the loop blocks the UI thread.
                    if (progressBar != null && progressBar.Value < progressBar.Maximum)
                    {
                        progressBar.Value += 1;
                        progressBar.Refresh();
                        Application.DoEvents();
                    }
                }
                db.Transaction.Commit();
            }
        }

        /// <summary>
        /// Opens a data context from the settings and delegates to the list overload.
        /// </summary>
        public static void DeleteAll(List<long> cardholderIds)
        {
            using (CardholdersDataContext dataContext = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                DeleteAll(dataContext, cardholderIds);
            }
        }

        /// <summary>
        /// Opens a data context from the settings and delegates to the single-ID overload.
        /// </summary>
        public static void DeleteAll(long cardholderId)
        {
            using(CardholdersDataContext dataContext = new CardholdersDataContext(AppContext.One.Settings.CardholdersDBConnStr))
            {
                DeleteAll(dataContext, cardholderId);
            }
        }

        /// <summary>
        /// Deletes every photo row of the cardholder, of all types, tables and columns, then
        /// submits at once.
        /// </summary>
        public static void DeleteAll(CardholdersDataContext dataContext, long cardholderId)
        {
            var q = (from photo in dataContext.Photos
                     where cardholderId == photo.Cardholder_ID
                     select photo).ToList();

            dataContext.Photos.DeleteAllOnSubmit(q);

            dataContext.SubmitChanges();
        }

        /// <summary>
        /// Same as the single-ID overload for many cardholders in one query; an empty list matches
        /// no rows, so nothing is deleted.
        /// </summary>
        public static void DeleteAll(CardholdersDataContext dataContext, List<long> cardholderIds)
        {
            var q = (from photo in dataContext.Photos
                     where cardholderIds.Contains(photo.Cardholder_ID)
                     select photo).ToList();

            dataContext.Photos.DeleteAllOnSubmit(q);
            
            dataContext.SubmitChanges();
        }
        #endregion //Extenders
    }
}
