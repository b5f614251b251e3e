/*
 * Writes a temporary file with a header, an order with a sixth field and a line with an invalid
 * date. The header is dropped into Header because "DOS" fails to parse as a date. The invalid line
 * is still returned, marked ParseError.
 */
using System.Collections.Generic;
using System.IO;
using NUnit.Framework;

namespace SharedCodeCS.Entity.Orders.Tests
{
    [TestFixture]
    public class CancelOrderFileParserTest
    {
        [Test]
        public void Parse_HeaderOrdersAndBadLine()
        {
            string file = Path.GetTempFileName();
            File.WriteAllLines(file, new string[] {
                "Order Id,MRN,DOS,Physician,Patient",
                "4162,01,03/05/2009,Porter Samuel,Smith John,extra",
                "4163,02,not a date,Porter Samuel,Doe Jane" });
            List<CancelOrderData> orders = CancelOrderFileParser.Parse(file);
            // The file can go now, since Parse has read every line and Header is static.
            File.Delete(file);

            Assert.AreEqual("Order Id,MRN,DOS,Physician,Patient", CancelOrderFileParser.Header);
            Assert.AreEqual(2, orders.Count);
            Assert.AreEqual("4162", orders[0].OrderId);
            Assert.AreEqual("Smith John", orders[0].PatientNameinFile);
            // Split with a limit of six fields leaves "extra" whole as the rest of the line.
            Assert.AreEqual("extra", orders[0].RestOfFieldsinFile);
            Assert.IsFalse(orders[0].ParseError);
            Assert.IsTrue(orders[1].ParseError);
        }
    }
}
