/*
 * Wraps an Order for display and copying.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using System.Data .OleDb;
	using IxneLia.SharedCodeCS.DAO;
	using IxneLia.SharedCodeCS.Util;

	/// <summary>
	/// Summary description for SuperOrder.
	/// </summary>
	public class SuperOrder
	{
		public Order order;

		/// <summary>
		/// The no-argument form builds a new Order with a new Patient and Physician, so those
		/// members are not null.
		/// </summary>
		public SuperOrder()
		{
			this.order = new Order();
			this.order.patient          = new Patient();
			this.order.orderingPhysician= new Physician();
		}

        public SuperOrder(Order order)
        {
            this.order = order;
        }

		public override string ToString()
		{
			// Display text is the order id.
			return this.order.id.ToString() + "";
		}

		public bool CanEdit()
		{
			return true;
		}

		/// <summary>
		/// After the whole entity is copied, the physician and patient are replaced with copies
		/// made through their own wrappers.
		/// </summary>
		public Order CloneOrder()
		{
			Order clone = (Order) EntityUtil.CloneEntity ( this.order );
			clone.orderingPhysician = new Entity.Physicians.SuperPhysician ( this.order.orderingPhysician ).ClonePhysician();
			clone.patient           = new SuperPatient ( this.order.patient ).ClonePatient();
			return clone;
		}
	}
}
