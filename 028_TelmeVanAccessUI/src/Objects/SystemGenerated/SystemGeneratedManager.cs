using System;
using TelmeVan.Types;

namespace TelmeVan.AccessUI.Objects.SystemGenerated
{
	/// <summary>
	/// WORK IN PROGRESS (declarations only): the system-generated objects of a door and the
	/// lockdown procedures of a building's controllers.
	/// </summary>
	public class SystemGeneratedManager
	{
		public static SystemGeneratedManager Instance { get; } = new SystemGeneratedManager();

		public void UpdateSysObjects(Door door) { throw new NotImplementedException(); }

		public static void DeleteSysObjects(Door door) { throw new NotImplementedException(); }

		public static void DeleteProceduresForBuilding(short scpId) { throw new NotImplementedException(); }

		public void CreateLockdownProcedures(short scpId, short buildingId) { throw new NotImplementedException(); }

		public void ExecuteProcedureForBuidlingMode(short scpId, BuildingMode mode) { throw new NotImplementedException(); }
	}
}
