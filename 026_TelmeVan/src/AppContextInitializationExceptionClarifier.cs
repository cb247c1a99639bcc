/*
 * Turns any startup exception into a FatalStartupException and keeps the original exception as its
 * inner exception. A TypeInitializationException wrapping an AppSettingsInitializationException
 * two levels down gets a fixed database message if a SqlException lies beneath it, or otherwise
 * the settings exception's own message. Every other exception, null included, gets a generic
 * prefix followed by its message.
 */
using TelmeVan.Settings;
using System;
using System.ComponentModel;
using System.Data.SqlClient;

namespace TelmeVan
{
	public static class AppContextInitializationExceptionClarifier
	{
		[Localizable(false)]
		private static string GetAppContextInitializationFailureMessage(Exception ex)
		{
			String interiorMessage = null;
			if (ex != null)
			{
				interiorMessage = ex.Message;
			}
			// the string for this message is not configurable or localizable.
			var msg = string.Format("Fundamental application services creation failed: {0}", interiorMessage);
			return msg;
		}

		private static FatalStartupException CreateFatalStartupException(Exception ex)
		{
			var msg = GetAppContextInitializationFailureMessage(ex);
			return new FatalStartupException(msg, ex);
		}

		public static void ThrowClarified(Exception ex)
		{
			// Always throws and never returns; it throws the result of Clarify.
			throw Clarify(ex);
		}


		public static FatalStartupException Clarify(Exception ex)
		{
			const string SqlServerConnectionProblemMessage = 
				"Database connection failed. \r\nBe sure your database is running and you are using the correct logon.";

			// Only the chain ex → InnerException → InnerException is checked, so a settings
			// exception at any other depth takes the generic path.
			if (ex is TypeInitializationException)
			{
				if (ex.InnerException != null && ex.InnerException.InnerException is AppSettingsInitializationException)
				{
					if (ex.InnerException.InnerException.InnerException is SqlException)
					{
						return new FatalStartupException(SqlServerConnectionProblemMessage, ex);
					}
					else
					{
						var msg = GetAppContextInitializationFailureMessage(ex.InnerException.InnerException);
						return new FatalStartupException(msg, ex);
					}
				}
				else
				{
					return CreateFatalStartupException(ex);
				}
			}
			else
			{
				var fatalException = CreateFatalStartupException(ex);
				return fatalException;
			}
		}
	}
}
