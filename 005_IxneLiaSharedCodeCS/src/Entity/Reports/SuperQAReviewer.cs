/*
 * Wraps a QAReviewer for display and copying.
 */
namespace IxneLia.SharedCodeCS.Entity.Reports
{
	using IxneLia.SharedCodeCS.DAO;
	using IxneLia.SharedCodeCS.Util;
	using IxneLia.SharedCodeCS.Entity.TransAccounts;

	/// <summary>
	/// Summary description for QAReviewer.
	/// </summary>
	public class SuperQAReviewer
	{
		private QAReviewer qAReviwer=null;
		
		public SuperQAReviewer()
		{
			this.qAReviwer = new QAReviewer();
		}

		public SuperQAReviewer(QAReviewer qaReviwer)
		{
			this.qAReviwer = qaReviwer;
		}

		public QAReviewer QAReviewer
		{
			get
			{
				return this.qAReviwer;
			}
		}

		/// <summary>
		/// Shows "&lt;Unassigned&gt;" only when both names are empty. Otherwise it is "last, first"
		/// even if one part is empty, e.g. ", B".
		/// </summary>
		public override string ToString()
		{
			string qaReviewerString = "";
			if(this.QAReviewer.lastName == "" && this.QAReviewer.firstName == "")
			{
				qaReviewerString = "<Unassigned>";
			}
			else
			{	
				qaReviewerString = this.QAReviewer.lastName+", "+ this.QAReviewer.firstName;
			}
			return qaReviewerString;
		}

		/// <summary>
		/// Hands the copy to EntityUtil.CloneEntity and casts the result back to QAReviewer.
		/// </summary>
		public QAReviewer CloneQAReviewer()
		{
			return (QAReviewer) EntityUtil.CloneEntity ( this.QAReviewer );
		}
	}
}
