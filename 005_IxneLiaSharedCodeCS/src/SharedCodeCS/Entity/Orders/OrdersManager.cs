using System;
using System.Collections.Generic;
using IxneLia.SharedCodeCS.Entity;

namespace SharedCodeCS.Entity.Orders
{
    /// <summary>
    /// Cancels the orders listed in a cancel-order file and keeps the outcome of the last run in
    /// five lists, one per result that ExportCancelOrders writes out.
    /// </summary>
    public class OrdersManager : Manager
    {
        /// <summary>
        /// The outcomes, as the server names them in OrderEx.responseStatus.
        /// </summary>
        public const string StatusSuccess = "Success";
        public const string StatusNotFound = "Not Found";
        public const string StatusDuplicate = "Duplicate";
        public const string StatusOrderInUse = "Order In Use";

        private static List<CancelOrderData> listSuccessOrderData = new List<CancelOrderData>();
        private static List<CancelOrderData> listNotFoundOrderData = new List<CancelOrderData>();
        private static List<CancelOrderData> listDuplicateOrderData = new List<CancelOrderData>();
        private static List<CancelOrderData> listErrorOrderData = new List<CancelOrderData>();
        private static List<CancelOrderData> listOrderInUseOrderData = new List<CancelOrderData>();

        public static List<CancelOrderData> ListSuccessOrderData
        {
            get { return listSuccessOrderData; }
        }

        public static List<CancelOrderData> ListNotFoundOrderData
        {
            get { return listNotFoundOrderData; }
        }

        public static List<CancelOrderData> ListDuplicateOrderData
        {
            get { return listDuplicateOrderData; }
        }

        /// <summary>
        /// Lines that could not be parsed or processed, and orders the server answered with any
        /// other status.
        /// </summary>
        public static List<CancelOrderData> ListErrorOrderData
        {
            get { return listErrorOrderData; }
        }

        public static List<CancelOrderData> ListOrderInUseOrderData
        {
            get { return listOrderInUseOrderData; }
        }

        /// <summary>
        /// Cancels, in transAccount, each order of the cancel-order file and sorts the outcomes into the
        /// lists, which it empties first. A line that cannot be parsed, or whose order the server could not
        /// process (the reason in ErrorInProcess), goes to the error list; no order found is Not Found;
        /// each order found goes to the list of its responseStatus, an unknown one to the error list.
        /// </summary>
        public void CancelOrders(string pathName, string transAccount)
        {
            listSuccessOrderData.Clear();
            listNotFoundOrderData.Clear();
            listDuplicateOrderData.Clear();
            listErrorOrderData.Clear();
            listOrderInUseOrderData.Clear();
            foreach (CancelOrderData orderData in CancelOrderFileParser.Parse(pathName))
            {
                if (orderData.ParseError)
                {
                    listErrorOrderData.Add(orderData);
                    continue;
                }
                OrderEx order = new OrderEx();
                order.id = orderData.OrderId;
                order.transAccount = transAccount;
                order.dateOfService = orderData.OrderDOS;
                order.patient = new Patient();
                order.patient.mrn = orderData.MRN;
                order.patient.transAccount = transAccount;
                OrderEx[] results;
                try
                {
                    results = TransWrapper.ProcessCancelOrder(order);
                }
                catch (Exception ex)
                {
                    orderData.ErrorInProcess = ex.Message;
                    listErrorOrderData.Add(orderData);
                    continue;
                }
                if (results == null || results.Length == 0)
                {
                    listNotFoundOrderData.Add(orderData);
                    continue;
                }
                foreach (OrderEx result in results)
                {
                    CancelOrderData outcome = new CancelOrderData();
                    outcome.LineData = orderData.LineData;
                    outcome.OrderId = orderData.OrderId;
                    outcome.MRN = orderData.MRN;
                    outcome.OrderDOS = orderData.OrderDOS;
                    outcome.PhysicianNameinFile = orderData.PhysicianNameinFile;
                    outcome.PatientNameinFile = orderData.PatientNameinFile;
                    outcome.RestOfFieldsinFile = orderData.RestOfFieldsinFile;
                    outcome.TransId = result.transId;
                    outcome.FirstName = result.physicianFirstName;
                    outcome.LastName = result.physicianLastName;
                    if (result.responseStatus == StatusSuccess)
                        listSuccessOrderData.Add(outcome);
                    else if (result.responseStatus == StatusNotFound)
                        listNotFoundOrderData.Add(outcome);
                    else if (result.responseStatus == StatusDuplicate)
                        listDuplicateOrderData.Add(outcome);
                    else if (result.responseStatus == StatusOrderInUse)
                        listOrderInUseOrderData.Add(outcome);
                    else
                    {
                        outcome.Error = result.responseStatus;
                        listErrorOrderData.Add(outcome);
                    }
                }
            }
        }
    }
}
