/*
 * Builds a lock by id: without a parent it calls Read; with one, ReadCreateIfAbsent then
 * SetDefault.
 */
namespace TelmeVan.AccessUI {
   public class EngageRmruLock : EngageLock {

      public EngageRmruLock(int id) : base(id, null) {
         this.Read();
      }

      public EngageRmruLock(int id, object parent) : base(id, parent) {

         this.ReadCreateIfAbsent();
			this.SetDefault();
      }
   }
}
