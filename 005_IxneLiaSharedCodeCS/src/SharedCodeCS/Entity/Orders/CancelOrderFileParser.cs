using System;
using System.Collections.Generic;
using System.IO;

namespace SharedCodeCS.Entity.Orders
{
    /// <summary>
    /// Reads a cancel-order file: one order to cancel per line, as comma-separated fields
    /// order id, patient MRN, date of service, physician name, patient name; anything after the
    /// fifth comma is kept as the rest of the line. A first line that is not an order (its date
    /// of service is no date) is the file's header, kept in Header for the reports.
    /// </summary>
    public class CancelOrderFileParser
    {
        public const char Delimiter = ',';
        public const int FieldCount = 5;

        private static string header = null;

        /// <summary>
        /// The header line of the last file parsed, or null when it had none.
        /// </summary>
        public static string Header
        {
            get { return header; }
        }

        public static List<CancelOrderData> Parse(string pathName)
        {
            header = null;
            List<CancelOrderData> orders = new List<CancelOrderData>();
            string[] lines = File.ReadAllLines(pathName);
            for (int i = 0; i < lines.Length; i++)
            {
                if (lines[i].Trim().Length == 0)
                {
                    continue;
                }
                CancelOrderData orderData = ParseLine(lines[i]);
                if (i == 0 && orderData.ParseError)
                {
                    header = lines[i];
                    continue;
                }
                orders.Add(orderData);
            }
            return orders;
        }

        /// <summary>
        /// A line with too few fields, no order id or a date of service that is no date is marked
        /// ParseError, with the reason in Error.
        /// </summary>
        private static CancelOrderData ParseLine(string line)
        {
            CancelOrderData orderData = new CancelOrderData();
            orderData.LineData = line;
            string[] fields = line.Split(new char[] { Delimiter }, FieldCount + 1);
            if (fields.Length < FieldCount)
            {
                orderData.ParseError = true;
                orderData.Error = "Expected " + FieldCount + " fields, found " + fields.Length;
                return orderData;
            }

            orderData.OrderId = fields[0].Trim();
            orderData.MRN = fields[1].Trim();
            orderData.OrderDOS = fields[2].Trim();
            orderData.PhysicianNameinFile = fields[3].Trim();
            orderData.PatientNameinFile = fields[4].Trim();
            if (fields.Length > FieldCount)
            {
                orderData.RestOfFieldsinFile = fields[FieldCount];
            }

            DateTime dos;
            if (orderData.OrderId.Length == 0)
            {
                orderData.ParseError = true;
                orderData.Error = "Order id is missing";
            }
            else if (!DateTime.TryParse(orderData.OrderDOS, out dos))
            {
                orderData.ParseError = true;
                orderData.Error = "Date of service is not a date: " + orderData.OrderDOS;
            }
            return orderData;
        }
    }
}
