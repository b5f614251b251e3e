// Namespaces that files of this part name in their usings but that hold no type here: declared
// empty so that the usings resolve. (IxneLia.SharedCodeCS.Application and .Exception are left out:
// they would hide System.Windows.Forms.Application and System.Exception in this part's code.)
namespace IxneLia.SharedCodeCS.ASPCodeBehind { }
namespace IxneLia.SharedCodeCS.Auth { }
namespace IxneLia.SharedCodeCS.Controller { }
namespace IxneLia.SharedCodeCS.DAO { }
namespace IxneLia.SharedCodeCS.Enumerations { }
namespace IxneLia.SharedCodeCS.EventExtensions { }
namespace IxneLia.SharedCodeCS.Exceptions.WebService { }
namespace IxneLia.SharedCodeCS.Managers { }
namespace IxneLia.SharedCodeCS.Transaction { }
namespace IxneLia.SharedCodeCS.UserInterface { }
namespace IxneLia.SharedCodeCS.Views { }
namespace IxneLia.SharedCodeCS.WebService.Dtos { }
namespace IxneLia.SharedCodeCS.Entity.AccountGroups { }
namespace IxneLia.SharedCodeCS.Entity.Annotations { }
namespace IxneLia.SharedCodeCS.Entity.Common { }
namespace IxneLia.SharedCodeCS.Entity.ExceptionWrapper { }
namespace IxneLia.SharedCodeCS.Entity.Metadata { }
namespace IxneLia.SharedCodeCS.Entity.Patients { }
namespace IxneLia.SharedCodeCS.Entity.PreferredTypistGroups { }
namespace IxneLia.SharedCodeCS.Entity.Priorities { }
namespace IxneLia.SharedCodeCS.Entity.QA { }
namespace IxneLia.SharedCodeCS.Entity.Status { }
namespace IxneLia.SharedCodeCS.Entity.Transcriptionists { }
namespace IxneLia.SharedCodeCS.Entity.Users { }
namespace IxneLia.SharedCodeCS.Entity.VoiceWorktypes { }
namespace IxneLia.SharedCodeCS.Entity.Worktypes { }
namespace IxneLia.WordController { }
