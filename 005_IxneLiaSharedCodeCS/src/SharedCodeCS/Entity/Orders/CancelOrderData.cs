/*
 * Holds one cancel-order record parsed from an input line. It keeps the raw line and any parse or
 * processing error alongside the parsed fields, so the record can be sorted into result lists and
 * written out later. Every member is a plain get/set property over a private field, with no
 * validation or conversion.
 */
namespace SharedCodeCS.Entity.Orders
{
    public class CancelOrderData

    {
        /// <summary>
        /// Each string field starts as null, so an unset value reaches callers as null rather than
        /// as an empty string. The exporter pads a null column out to spaces.
        /// </summary>
        private string _firstName = null;
        private string _lastName = null;
        private string _mrn = null;
        private string _orderId = null;
        private string _transId = null;
        private string _orderDOS = null;
        /// <summary>
        /// Keeps the input line exactly as it was read. The exporter writes it back unchanged for
        /// the Not Found and Error results instead of formatting the parsed fields.
        /// </summary>
        private string _lineData = null;
        private string _patientNameinFile = null;
        private string _physicianNameinFile = null;
        private string _errorInProcess = null;

        /// <summary>
        /// Stays false until something sets it; nothing in this type sets it.
        /// </summary>
        private bool _parseError = false;
        private string _restOfFieldsinFile = null;
        private string _error = null;

        public string FirstName
        {
            get { return _firstName; }
            set { _firstName = value; }
        }

        public string LastName
        {
            get { return _lastName; }
            set { _lastName = value; }
        }

        public string MRN
        {
            get { return _mrn; }
            set { _mrn = value; }
        }

        public string OrderId
        {
            get { return _orderId; }
            set { _orderId = value; }
        }

        public string TransId
        {
            get { return _transId; }
            set { _transId = value; }
        }

        public string OrderDOS
        {
            get { return _orderDOS; }
            set { _orderDOS = value; }
        }

        public string LineData
        {
            get { return _lineData; }
            set { _lineData = value; }
        }

        public string PatientNameinFile
        {
            get { return _patientNameinFile; }
            set { _patientNameinFile = value; }
        }

        public string PhysicianNameinFile
        {
            get { return _physicianNameinFile; }
            set { _physicianNameinFile = value; }
        }

        public string ErrorInProcess
        {
            get { return _errorInProcess; }
            set { _errorInProcess = value; }
        }

        public bool ParseError
        {
            get { return _parseError; }
            set { _parseError = value; }
        }

        public string RestOfFieldsinFile
        {
            get { return _restOfFieldsinFile; }
            set { _restOfFieldsinFile = value; }
        }

        public string Error
        {
            get { return _error; }
            set { _error = value; }
        }


    }
}
