/*
 * Wraps a RoutingSlip. The default constructor creates the slip together with a new Physician.
 * CloneRoutingSlip copies the slip through EntityUtil.CloneEntity and then replaces its physician
 * with the result of SuperPhysician.ClonePhysician.
 */
using IxneLia.SharedCodeCS.Util;
using IxneLia.SharedCodeCS.Entity.Physicians;

namespace IxneLia.SharedCodeCS.Entity.Reports
{
	/// <summary>
	/// Adds the below methods to the RoutingSlip class.
	/// </summary>
	public class SuperRoutingSlip : IPersistableByFile
	{
		internal RoutingSlip routingSlip = null;

		public SuperRoutingSlip()
		{
			routingSlip = new RoutingSlip();
			routingSlip.physician = new Physician();
		}

		/// <summary>
		/// Stores the slip as given without setting its physician, unlike the default constructor.
		/// </summary>
		public SuperRoutingSlip(RoutingSlip routingSlip)
		{
			this.routingSlip = routingSlip;
		}

		public RoutingSlip RoutingSlip
		{
			get
			{
				return routingSlip;
			}
		}

        /// <summary>
        /// Clone a RoutingSlip object.
        /// </summary>
        public RoutingSlip CloneRoutingSlip()
        {
            RoutingSlip clonedRoutingSlip = (RoutingSlip)EntityUtil.CloneEntity(routingSlip);
            // Assigned after CloneEntity, so the returned slip's physician comes from
            // ClonePhysician rather than from whatever CloneEntity produced for that member.
            clonedRoutingSlip.physician = new SuperPhysician(routingSlip.physician).ClonePhysician();
            return clonedRoutingSlip;
        }

		public void SaveToPersistence(string filename)
		{
		}

		public void LoadFromPersistence(string filename)
		{
		}

	}
}
