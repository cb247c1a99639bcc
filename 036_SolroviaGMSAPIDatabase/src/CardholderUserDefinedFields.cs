/*
 * Returns the display names of the cardholder user-defined fields, ordered by Id.
 */
using System.Data;
using System.Data.SqlClient;

using Solrovia.GMS_API;
using Solrovia.GMS_API.AccessControl.Cardholder;

namespace Solrovia.GMS_API.Database
{
    public sealed class CardholderUserDefinedFields
    {
        /// <summary>
        /// Errors are swallowed, so the result is never null: it is an empty array when the query
        /// fails at once, or the names read so far when it fails part way.
        /// </summary>
        public static string[] GetListOfTexts()
        {
            System.Collections.ArrayList strList = new System.Collections.ArrayList();
            try
            {
                using (SqlDataReader reader = SqlDataAccess.ExecuteReader(CommandType.Text, "select Name from CARDUSERDEFS ORDER BY Id "))
                {
                    if (reader != null)
                    {
                        while (reader.Read())
                        {
                            strList.Add(reader.GetValue(0).ToString());
                        }
                        reader.Close();
                    }
                }
            }
            catch
            {
            }
            
            return (string[])strList.ToArray(typeof(string));
        }

    }
}
