/*
 * Holds one alarm acknowledgement note in memory and saves or loads it through stored procedures
 * on the system database. Create and Update send the same parameter set to the same procedure,
 * built by AddCreateUpdateParameters. Read fills the properties from the row returned for
 * AlarmAckNoteId, and Delete sends only that id. Each call opens its own connection. A failure is
 * traced, wrapped in a data exception type matching the operation, and rethrown only when
 * AppContext's exception handler returns true; otherwise the method returns normally.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Threading;
using TelmeVan.Access.Common;
using TelmeVan.Common.Security;
using TelmeVan.Data;
using TelmeVan.Data.Common.Access;
using TelmeVan.Data.SqlClient;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
   public class AlarmAckNote
   {
      /// <summary>
      /// Guid.Empty here means no author has been set yet, which is what makes the Author getter
      /// fall back to the current principal.
      /// </summary>
      private Guid _guidAuthorUserId = Guid.Empty;

      public bool UsedSavedResponse { get; set; }
      public long AlarmAckNoteId { get; set; } = -1;
      public long AlarmAckId { get; set; } = -1;

      public string Name { get; set; }

      public Guid Author
      {
         get
         {
            // The id is taken from the thread principal on first read and then cached, so a later
            // change of principal does not change it. Setting Author to Guid.Empty makes the next
            // read fetch it again. The cast throws InvalidCastException if the identity is not an
            // IDIdentity.
            if (_guidAuthorUserId == Guid.Empty)
            {
               _guidAuthorUserId =
                  ((IDIdentity)Thread.CurrentPrincipal.Identity).UserId;
            }
            return _guidAuthorUserId;
         }
         set
         {
            _guidAuthorUserId = value;
         }
      }
      public int AlarmAckResponseId { get; set; } = -1;
      public string ResponseData { get; set; } = string.Empty;

      public int SourceType { get; set; } = (int)AlarmNoteSourceType.AccessAlarm;
      /// <summary>
      /// Both timestamps are captured when the object is built, and Read overwrites them with the
      /// stored values.
      /// </summary>
      public DateTime CreateDate { get; set; } = DateTime.Now;
      public DateTime CreateDateGmt { get; set; } = DateTime.Now.ToUniversalTime();

      public int TransactionType { get; set; } = (int)AlarmNoteType.AccessAlarmResponse;

      public AlarmAckNote(long alarmAckNoteId, object parent)
      {
         AlarmAckNoteId = alarmAckNoteId;
         // Convert.ToInt64 accepts any convertible parent value; for example, a boxed int 42 or
         // the string "42" both become 42L, and null becomes 0. A value that cannot be converted
         // throws here, outside any of the try blocks.
         AlarmAckId = Convert.ToInt64(parent);
      }
      public void Create()
      {
         try
         {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               conn.Open();
               using (SqlCommand sqlCmd = new SqlCommand("ID_AlarmAckNoteCreateUpdate", conn))
               {
                  sqlCmd.CommandType = CommandType.StoredProcedure;
                  // The procedure's result is not read back, so after Create, AlarmAckNoteId keeps
                  // whatever value it had before the call.
                  AddCreateUpdateParameters(sqlCmd);
                  sqlCmd.ExecuteNonQuery();
               }
            }
         }
         catch (CreateDataException ex)
         {
            // A CreateDataException raised inside the block is rethrown unchanged, keeping its
            // stack, only when the handler returns true; otherwise the failure is swallowed.
            if (AppContext.One.ExHandler.Handle(ex))
               throw;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            // Any other exception is written to trace first, then wrapped with this class's name
            // so the handler sees a CreateDataException.
            CreateDataException dbex = new CreateDataException(ex, Constant.ExceptionFailAccessBoCreate,
                                                               GetType().Name);
            if (AppContext.One.ExHandler.Handle(dbex))
               throw dbex;
         }
      }

      public void Read()
      {
         try
         {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               conn.Open();
               using (SqlCommand sqlCmd = new SqlCommand("ID_AlarmAckNoteRead", conn))
               {
                  sqlCmd.CommandType = CommandType.StoredProcedure;

                  var parmIn = new SqlParameter("@AlarmAckNote_ID", SqlDbType.BigInt);
                  parmIn.SetLong(AlarmAckNoteId);
                  sqlCmd.Parameters.Add(parmIn);

                  using (SqlDataReader sqlReader = sqlCmd.ExecuteReader())
                  {
                     // Only the first row is used. If no row comes back, every property keeps its
                     // current value and no error is raised.
                     if (sqlReader.Read())
                     {
                        AlarmAckNoteId = sqlReader["AlarmAckNote_ID"].GetLong();
                        AlarmAckId = sqlReader["AlarmAck_ID"].GetLong();
                        CreateDate = sqlReader["NoteDateTime"].GetDateTime();
                        CreateDateGmt = sqlReader["NoteGMTDateTime"].GetDateTime();
                        UsedSavedResponse = sqlReader["UsedSavedAlarmAckResponse"].GetBool(false);
                        AlarmAckResponseId = sqlReader["AlarmAckResponse_ID"].GetInt();
                        ResponseData = sqlReader["NoteData"].GetString();
                     }
                  }
               }//Using SqlCmd
            }//Using SqlCon
         }
         catch (ReadDataException ex)
         {
            if (AppContext.One.ExHandler.Handle(ex))
               throw;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            ReadDataException dbex = new ReadDataException(ex, Constant.ExceptionFailAccessBoRead,
                                                               GetType().Name);
            if (AppContext.One.ExHandler.Handle(dbex))
               throw dbex;
         }
      }

      public void Update()
      {
         try
         {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               conn.Open();
               using (SqlCommand sqlCmd = new SqlCommand("ID_AlarmAckNoteCreateUpdate", conn))
               {
                  sqlCmd.CommandType = CommandType.StoredProcedure;
                  // Identical to Create apart from the exception types, so both rely on the
                  // procedure's own handling of the id values passed in.
                  AddCreateUpdateParameters(sqlCmd);
                  sqlCmd.ExecuteNonQuery();
               }//Using SqlCmd
            }//Using SqlCon
         }
         catch (UpdateDataException ex)
         {
            if (AppContext.One.ExHandler.Handle(ex))
               throw;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            UpdateDataException dbex = new UpdateDataException(ex, Constant.ExceptionFailAccessBoUpdate,
                                                               GetType().Name);
            if (AppContext.One.ExHandler.Handle(dbex))
               throw dbex;
         }
      }

      public void Delete()
      {
         try
         {
            using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.SystemDBConnStr))
            {
               conn.Open();
               using (SqlCommand sqlCmd = new SqlCommand("ID_AlarmAckNoteDelete", conn))
               {
                  sqlCmd.CommandType = CommandType.StoredProcedure;
                  var parmIn = new SqlParameter("@AlarmAckNote_ID", SqlDbType.BigInt);
                  parmIn.SetLong(AlarmAckNoteId);
                  sqlCmd.Parameters.Add(parmIn);
                  sqlCmd.ExecuteNonQuery();
               }
            }
         }
         catch (IDDataException ex)
         {
            // Exceptions of type IDDataException go to the handler as they are; anything else is
            // wrapped in a DeleteDataException.
            if (AppContext.One.ExHandler.Handle(ex))
               throw;
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            DeleteDataException dbex = new DeleteDataException(ex, Constant.ExceptionFailAccessBoDelete,
                                                               GetType().Name);
            if (AppContext.One.ExHandler.Handle(dbex))
               throw dbex;
         }
      }

      public override string ToString()
      {
         // None of the persistence methods set Name, so this returns null unless a caller assigns
         // it.
         return Name;
      }

      /// <summary>
      /// With CommandType.StoredProcedure, SqlClient binds parameters by name, so these names must
      /// match the procedure's declared parameters; the order in which they are added does not
      /// matter.
      /// </summary>
      private void AddCreateUpdateParameters(SqlCommand sqlCmd)
      {
         var parmIn = new SqlParameter("@AlarmAckNote_ID", SqlDbType.BigInt);
         parmIn.SetLong(AlarmAckNoteId);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@AlarmAck_ID", SqlDbType.BigInt);
         parmIn.SetLong(AlarmAckId);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@NoteDateTime", SqlDbType.DateTime);
         parmIn.SetDateTime(CreateDate);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@NoteGMTDateTime", SqlDbType.DateTime);
         parmIn.SetDateTime(CreateDateGmt);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@UsedSavedAlarmAckResponse", SqlDbType.Bit);
         parmIn.SetBool(UsedSavedResponse);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@AlarmAckResponse_ID", SqlDbType.Int);
         parmIn.SetInt(AlarmAckResponseId);
         sqlCmd.Parameters.Add(parmIn);

         parmIn = new SqlParameter("@NoteData", SqlDbType.NVarChar);
         parmIn.SetString(ResponseData);
         sqlCmd.Parameters.Add(parmIn);

         // Reading Author here means a note saved without an explicit author takes the current
         // principal's user id at the moment of the save.
         parmIn = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier)
         {
            Value = Author
         };
         sqlCmd.Parameters.Add(parmIn);

      }// AddCreateUpdateParameters

   }

}
