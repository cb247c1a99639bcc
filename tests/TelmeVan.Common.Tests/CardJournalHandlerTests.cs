using System;
using TelmeVan.Common.JournalHandlers;
using Xunit;

namespace TelmeVan.Common.Tests
{
    public class CardJournalHandlerTests
    {
        /// <summary>
        /// The entry is written by a stored procedure of the system database (SQL Server); before
        /// that, an entry with no user is refused, and with no settings and no alternative
        /// connection string there is no database to write it to.
        /// </summary>
        [Fact]
        public void AJournalEntryIsRefusedWithoutAUserOrADatabase()
        {
            Assert.Throws<ArgumentNullException>(() => CardJournalHandler.JournalCardAdd(null, null, 7, 1001, true, false));

            var error = Assert.Throws<ApplicationException>(() => CardJournalHandler.JournalCardAdd("admin", null, 7, 1001, true, false));
            Assert.Equal("No database connection string is defined", error.Message);
        }
    }
}
