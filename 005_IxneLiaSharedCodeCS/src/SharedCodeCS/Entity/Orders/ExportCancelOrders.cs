/*
 * Writes one group of cancel-order results to a file, chosen by a result string. Each group is
 * written either as fixed-width report lines or as the original input lines.
 * ExportDataInCSVAndTextFormat opens the file and reads the matching static list on OrdersManager.
 * For Success, Duplicate and Order In Use it formats each record through BuildOutputFile, which
 * pads every field to a fixed width with PopulateCols. For Not Found and Error it echoes each
 * record's LineData. Header lines are written only when CancelOrderFileParser.Header has been set.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;

namespace SharedCodeCS.Entity.Orders
{
    public class ExportCancelOrders
    {
        public ExportCancelOrders()
        {
            
        }

        /// <summary>
        /// resultAction is compared exactly, including case, against five values. Any other value
        /// leaves the file created but empty. FileMode.Create creates the file or truncates an
        /// existing one before any list is read. So an empty list still yields a file that is
        /// either zero-length or holds only header lines.
        /// </summary>
        public void ExportDataInCSVAndTextFormat(string pathName, string resultAction)
        {
            //Action which success   "Success" or Not found "Not Found" or Duplicate "Duplicate"
            string action = resultAction;

            using (FileStream fs = new FileStream(pathName, FileMode.Create))
            {
                using (StreamWriter w = new StreamWriter(fs))
                {
                    if (action == "Success")
                    {
                        // For the fixed-width results the parser's header acts only as a switch.
                        // Its text is not written; a column title line and an underline row are
                        // printed instead.
                        if (CancelOrderFileParser.Header != null)
                        {
                            w.WriteLine("Order Id       Phy. First Name\t   Phy. Last Name       MRN             D.O.S        Phyician Name in File         Patient Name in file");
                            w.WriteLine("========       ===============     ===============     ========       ==========     =====================         =========================");

                        }

                        foreach (CancelOrderData orderData in OrdersManager.ListSuccessOrderData)
                        {
                            string data = BuildOutputFile(orderData, action);
                            w.WriteLine(data);
                        }
                    }

                    if (action == "Not Found")
                    {
                        if (CancelOrderFileParser.Header != null)
                        {
                            // For raw-line results the parser's own header text is copied as-is,
                            // ahead of the original lines.
                            w.WriteLine(CancelOrderFileParser.Header);
                        }

                        foreach (CancelOrderData orderData in OrdersManager.ListNotFoundOrderData)
                        {
                            w.WriteLine(orderData.LineData);
                        }
                    }
                    if (action == "Duplicate")
                    {
                        if (CancelOrderFileParser.Header != null)
                        {
                            // This header has a Trans Id column and the Success header does not,
                            // because BuildOutputFile adds TransId for every action except
                            // Success.
                            w.WriteLine("Order Id       Trans Id       Phy. First Name     Phy. Last Name       MRN             DOS          Phyician Name in File         Patient Name in file");
                            w.WriteLine("========       ========       ===============     ===============     ========\t     ==========     =====================         ====================");
                        }

                        foreach (CancelOrderData orderData in OrdersManager.ListDuplicateOrderData)
                        {
                            string data = BuildOutputFile(orderData, action);
                            w.WriteLine(data);
                        }
                    }

                    if (action == "Error")
                    {
                        if (CancelOrderFileParser.Header != null)
                        {
                            w.WriteLine(CancelOrderFileParser.Header);
                        }

                        foreach (CancelOrderData orderData in OrdersManager.ListErrorOrderData)
                        {
                            w.WriteLine(orderData.LineData);
                        }
                    }

                    if (action == "Order In Use")
                    {
                        if (CancelOrderFileParser.Header != null)
                        {
                            w.WriteLine("Order Id       Trans Id       Phy. First Name     Phy. Last Name       MRN             DOS          Phyician Name in File         Patient Name in file");
                            w.WriteLine("========       ========       ===============     ===============     ========\t     ==========     =====================         ====================");
                        }

                        foreach (CancelOrderData orderData in OrdersManager.ListOrderInUseOrderData)
                        {
                            string data = BuildOutputFile(orderData, action);

                            w.WriteLine(data);
                        }

                    }
                }
            }
        }

        /// <summary>
        /// build output line for Success, Duplicate and Order In Use
        /// </summary>
        /// <param name="exportOrderData"></param>
        /// <param name="resultAction"></param>
        public string BuildOutputFile(CancelOrderData exportOrderData, string resultAction)
        {
            // Columns in order and width are: order id 15, trans id 15 (left out for Success),
            // first name 20, last name 20, MRN 15, date of service 15, physician name in file 30
            // and patient name in file 30. That gives 145 characters for Success and 160
            // otherwise, as long as no value overflows its column. The capacity of 250 is only the
            // builder's starting size.
            StringBuilder dataLine = new StringBuilder(250);
            int lengthOfOrderId = 15;
            int lengthOfMrn = 15;
            int lengthOfDOS = 15;
            int lengthOfFirstName = 20;
            int lengthOfLastName = 20;
            int lengthOfTransId = 15;
            int lengthOfPhyNameinFile = 30;
            int lengthOfPatNameinFile = 30;

            dataLine.Append(PopulateCols(lengthOfOrderId, exportOrderData.OrderId));
            // Any action string other than exactly "Success" gets the trans id column.
            if (resultAction != "Success")
            {
                dataLine.Append(PopulateCols(lengthOfTransId, exportOrderData.TransId));
            }           
           
            dataLine.Append(PopulateCols(lengthOfFirstName, exportOrderData.FirstName));            
            dataLine.Append(PopulateCols(lengthOfLastName, exportOrderData.LastName));            
            dataLine.Append(PopulateCols(lengthOfMrn, exportOrderData.MRN));            
            dataLine.Append(PopulateCols(lengthOfDOS, exportOrderData.OrderDOS));            
            dataLine.Append(PopulateCols(lengthOfPhyNameinFile, exportOrderData.PhysicianNameinFile));
            dataLine.Append(PopulateCols(lengthOfPatNameinFile, exportOrderData.PatientNameinFile));

            return dataLine.ToString();
        }

        /// <summary>
        /// Right-pads value with spaces up to colLength, appending one space for each missing
        /// character. A null value counts as length 0 and becomes colLength spaces, because
        /// concatenating null with a string in C# yields that string. A value at or over colLength
        /// is returned unchanged rather than truncated, so every later column on the line shifts
        /// right. Example: colLength 15 with "12345" appends 10 spaces, giving a 15-character
        /// result.
        /// </summary>
        private string PopulateCols(int colLength, string value)
        {
            string space = " ";
            int len = 0;
            if (value != null)
            {
                len = value.Length;
            }

            for (int i = len; i < colLength; i++)
            {
                value = value + space;
            }


            return value;
        }

    }
}
