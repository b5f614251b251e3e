using System.IO;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.WebService.Tests;
using NUnit.Framework;

namespace SharedCodeCS.Entity.Orders.Tests
{
	/// <summary>
	/// Cancelling the orders of a file through OrdersManager against the stand-in, as orduser on the
	/// orders of account ccmt that only this test uses, and exporting each outcome.
	/// </summary>
	[TestFixture]
	public class CancelOrdersTest : StandInServerTest
	{
		static string Pad(int spaces)
		{
			return new string(' ', spaces);
		}

		[Test]
		public void CancelOrdersAndExport()
		{
			Managers.OrderManagerEnabled = true;
			StartManagers("orduser", "ord-Pass1");
			string file = Path.Combine(TempFolder, "cancel.csv");
			File.WriteAllLines(file, new string[] {
				"Order Id,MRN,DOS,Physician,Patient",
				"X-1,C01,05/06/2002,Wolf Dana,Brandt Hugo",
				"X-2,C01,05/06/2002,Wolf Dana,Brandt Hugo",
				"X-3,C01,05/06/2002,Wolf Dana,Brandt Hugo",
				"X-4,C01,05/06/2002,Wolf Dana,Brandt Hugo",
				"X-5,C01,06/31/2002,Wolf Dana,Brandt Hugo" });
			Managers.OrdersManager.CancelOrders(file, "ccmt");

			ExportCancelOrders export = new ExportCancelOrders();
			foreach (string action in new string[] { "Success", "Not Found", "Duplicate", "Error", "Order In Use" })
				export.ExportDataInCSVAndTextFormat(Path.Combine(TempFolder, action + ".txt"), action);
			string[] success = File.ReadAllLines(Path.Combine(TempFolder, "Success.txt"));
			Assert.AreEqual(3, success.Length);
			Assert.AreEqual("X-1" + Pad(12) + "Dana" + Pad(16) + "Wolf" + Pad(16) + "C01" + Pad(12) + "05/06/2002" + Pad(5) + "Wolf Dana" + Pad(21) + "Brandt Hugo", success[2].Trim());
			Assert.AreEqual(new string[] { "Order Id,MRN,DOS,Physician,Patient", "X-4,C01,05/06/2002,Wolf Dana,Brandt Hugo" },
				File.ReadAllLines(Path.Combine(TempFolder, "Not Found.txt")));
			string[] duplicates = File.ReadAllLines(Path.Combine(TempFolder, "Duplicate.txt"));
			Assert.AreEqual(4, duplicates.Length);
			StringAssert.StartsWith("X-2            7402", duplicates[3]);
			StringAssert.StartsWith("X-3            7403", File.ReadAllLines(Path.Combine(TempFolder, "Order In Use.txt"))[2]);
			StringAssert.StartsWith("X-5,", File.ReadAllLines(Path.Combine(TempFolder, "Error.txt"))[1]);

			// X-1 is cancelled now: the next run finds it no more.
			Managers.OrdersManager.CancelOrders(file, "ccmt");
			Assert.AreEqual(0, OrdersManager.ListSuccessOrderData.Count);
			Assert.AreEqual(2, OrdersManager.ListNotFoundOrderData.Count);
		}
	}
}
