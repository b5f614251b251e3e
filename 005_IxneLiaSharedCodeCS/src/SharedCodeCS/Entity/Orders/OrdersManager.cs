using System;
using System.Collections.Generic;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Entity;
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.WebService;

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
        /// Returns an unstarted handler that cancels, in transAccount, each order of the file.
        /// </summary>
        public AsynchRequestHandlerCancelOrders CancelOrders(string pathName, string transAccount)
        {
            AsynchRequestHandlerCancelOrders handler = new AsynchRequestHandlerCancelOrders();
            handler.TransWrapper = TransWrapper;
            handler.PathName = pathName;
            handler.TransAccount = transAccount;
            return handler;
        }

        internal static void ClearLists()
        {
            listSuccessOrderData.Clear();
            listNotFoundOrderData.Clear();
            listDuplicateOrderData.Clear();
            listErrorOrderData.Clear();
            listOrderInUseOrderData.Clear();
        }

        /// <summary>
        /// No order found is Not Found; several are Duplicate, one line each with its trans id;
        /// one order goes by its responseStatus.
        /// </summary>
        internal static void SortOutcome(CancelOrderData orderData, OrderEx[] results)
        {
            if (results == null || results.Length == 0)
            {
                listNotFoundOrderData.Add(orderData);
                return;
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

                string status = results.Length > 1 ? StatusDuplicate : result.responseStatus;
                if (status == StatusSuccess)
                    listSuccessOrderData.Add(outcome);
                else if (status == StatusDuplicate)
                    listDuplicateOrderData.Add(outcome);
                else if (status == StatusOrderInUse)
                    listOrderInUseOrderData.Add(outcome);
                else if (status == StatusNotFound)
                    listNotFoundOrderData.Add(outcome);
                else
                {
                    outcome.Error = status;
                    listErrorOrderData.Add(outcome);
                }
            }
        }
    }

    /// <summary>
    /// Parses the file, sends each order to the server and sorts the outcomes into the
    /// OrdersManager lists, which it empties first. A line that fails goes to the error list
    /// with the reason in ErrorInProcess and the run goes on; a cancel ends it.
    /// </summary>
    public class AsynchRequestHandlerCancelOrders : AsynchRequestHandler
    {
        public string PathName;
        public string TransAccount;

        public override void DoCall()
        {
            OrdersManager.ClearLists();
            foreach (CancelOrderData orderData in CancelOrderFileParser.Parse(PathName))
            {
                if (orderData.ParseError)
                {
                    OrdersManager.ListErrorOrderData.Add(orderData);
                    continue;
                }
                OrderEx order = new OrderEx();
                order.id = orderData.OrderId;
                order.transAccount = TransAccount;
                order.dateOfService = orderData.OrderDOS;
                order.patient = new Patient();
                order.patient.mrn = orderData.MRN;
                order.patient.transAccount = TransAccount;
                try
                {
                    OrdersManager.SortOutcome(orderData, TransWrapper.ProcessCancelOrder(order));
                }
                catch (RequestCancelledException)
                {
                    throw;
                }
                catch (Exception ex)
                {
                    Log.logEvent("Cancel order " + orderData.OrderId + " failed: " + ex.ToString());
                    orderData.ErrorInProcess = ex.Message;
                    OrdersManager.ListErrorOrderData.Add(orderData);
                }
            }
        }
    }
}
