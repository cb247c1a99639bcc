/*
 * Gathers the machine name, OS version text, the first processor's name and MHz from the registry,
 * and total physical memory from kernel32, all once in the constructor. Each gathering method
 * catches its own failure, so a bad step leaves its empty default while the rest still run. The
 * private data-member properties carry these values through a data contract, and
 * AsTablePropertiesTable lays them out as name/value rows.
 */
using System.Data;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;
using System;
using System.ComponentModel;
using Microsoft.Win32;

namespace TelmeVan
{
	/// <summary>
	/// A serializable class that gets some basic information about the computer.
	/// </summary>
	[DataContract]
	public class ServerInformation
	{
        [DataMember]
        private long TotalPhysicalMemory { get; set; }

        [DataMember]
        private string CpuDescription { get; set; }

        [DataMember]
        private string MachineName { get; set; }

        [DataMember]
        private int CpuSpeed { get; set; }

        [DataMember]
        private string OperatingSystem { get; set; }

        [DllImport("kernel32.dll")]
		[Localizable(false)]
        private static extern void GlobalMemoryStatus(out MemoryStatus stat);


        public ServerInformation()
		{
			GetMachineName();
			GetOsVersion();
			GetProcessorInfo();
			GetMemoryInfo();
		}
		

		private void GetMachineName(){
			try
			{
				// Set to empty first, so a throwing read below leaves an empty string rather than
				// null.
				MachineName = string.Empty;
				MachineName = System.Environment.MachineName;
			}
			catch{}
		}


		private void GetOsVersion(){
			try
			{
				OperatingSystem = string.Empty;
				OperatingSystem = System.Environment.OSVersion.VersionString;
			}
			catch{}
		}


		private void GetProcessorInfo(){
			try
			{
				CpuDescription = string.Empty;
				CpuSpeed = 0;
                // OpenSubKey returns null for a missing key, so the next line then throws, leaving
                // an empty description and speed 0.
                RegistryKey key = Registry.LocalMachine.OpenSubKey("HARDWARE\\DESCRIPTION\\System\\CentralProcessor\\0");
				
				CpuDescription = (string)key.GetValue("ProcessorNameString");
				// If this parse throws, the description read above is kept while the speed stays
				// 0.
				CpuSpeed = int.Parse(key.GetValue("~Mhz").ToString());

                key.Close();
			}
			catch{}
		}

		private void GetMemoryInfo(){
			try
			{
				MemoryStatus memStatus = new MemoryStatus();
				GlobalMemoryStatus(out memStatus);
				this.TotalPhysicalMemory = memStatus.TotalPhysical;
			}
			catch{}
		}
		
		
		public DataTable AsTablePropertiesTable()
		{
			DataTable table = new DataTable(TelmeVanResources.AboutComputerProperties);
			table.Columns.Add(TelmeVanResources.AboutPropertyName);
			table.Columns.Add(TelmeVanResources.AboutValue);

			table.Rows.Add(CreateRow(table, TelmeVanResources.AboutComputerName, MachineName));
			table.Rows.Add(CreateRow(table, TelmeVanResources.AboutOperatingSystem, OperatingSystem));
			table.Rows.Add(CreateRow(table, TelmeVanResources.AboutCPUDescription, CpuDescription));
			// A failed processor read shows here as "0".
			table.Rows.Add(CreateRow(table, TelmeVanResources.AboutCPUSpeed, CpuSpeed.ToString()));
			table.Rows.Add(CreateRow(table, TelmeVanResources.AboutTotalMemory, this.TotalPhysicalMemory.ToString()));
			return table;
		}


		/// <summary>
		/// Fills cells by index, so column 0 gets the name and 1 the value, matching the order
		/// added above; the caller adds the row.
		/// </summary>
		private static DataRow CreateRow(DataTable table, [Localizable(false)]string propertyName, string value)
		{
			DataRow row = table.NewRow();
			row[0] = propertyName;
            row[1] = value;
			return row;
		}
	}
}
