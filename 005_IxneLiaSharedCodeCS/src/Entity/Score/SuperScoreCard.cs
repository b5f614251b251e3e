/*
 * Wraps a ScoreCard and exposes each of its error counts as an int property, addressed by an
 * error-category code and an error-type code. It also exposes pass/fail and note properties that
 * read and write fields of the same ScoreCard. Every count property reads through getScoreCount
 * and, when the new value differs, writes through setScoreCount and sets IsDirty to 1, so all
 * count data lives in ScoreCard.scoreCardDetail rather than in this class. The static Save() takes
 * the manager's current card, enforces the QA-comment rule, and writes it to a .score file under
 * the common application data folder. It then raises every ...Changed event and finally clears
 * IsDirty. Load reads such a file back by name from the same folder.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using IxneLia.SharedCode2;
using IxneLia.SharedCodeCS.Util;
using System.Windows.Forms;

namespace IxneLia.SharedCodeCS.Entity.Score
{    
     /// <summary>
     /// Every property below is marked XmlIgnore, so with System.Xml.Serialization the XML form
     /// carries only the public fields, chiefly ScoreCard and IsDirty; the counts reach the file
     /// through ScoreCard's own detail array.
     /// </summary>
     [XmlRootAttribute("SuperScorecard")]
    public class SuperScoreCard
    {
         /// <summary>
         /// Category codes 1 to 4; each ScoreCardDetail stores one of them in errorCategory, and
         /// every count property passes one of them to getScoreCount and setScoreCount.
         /// </summary>
         public static int CAT_CRITICAL = 1;
         public static int CAT_MAJOR = 2;
         public static int CAT_MINOR = 3;
         public static int CAT_HCP = 4;

         /// <summary>
         /// Type codes for the CRITICAL category, 1 to 6. Type numbers restart in every category,
         /// so a detail is identified only by the (category, type) pair: type 1 is
         /// CRI_MedicalWordMisuse under category 1 but MIN_WordMisuse under category 3.
         /// </summary>
         public static int CRI_MedicalWordMisuse = 1;
         public static int CRI_Drug = 2;
         public static int CRI_LaboratoryValueAndTestName = 3;
         public static int CRI_OmittedDictation = 4;
         public static int CRI_PatientID = 5;
         public static int CRI_ProviderID = 6;
        
         /// <summary>
         /// Type codes for the MAJOR category, 1 to 9, always paired with CAT_MAJOR (2); several
         /// reuse numbers that mean something else in the other categories.
         /// </summary>
         public static int MAJ_MedicalWordMisuse = 1;
         public static int MAJ_OmittedDictation = 2;
         public static int MAJ_Formatting = 3;
         public static int MAJ_English = 4;
         public static int MAJ_PatientID = 5;
         public static int MAJ_ProviderID = 6;
         public static int MAJ_AbuseOfFlagging = 7;
         public static int MAJ_FailureToFlag = 8;
         public static int MAJ_ProtocolFailure = 9;
        
         /// <summary>
         /// Type codes for the MINOR category, 1 to 10, paired with CAT_MINOR (3); this category
         /// alone has typos, grammar and comprehension types.
         /// </summary>
         public static int MIN_WordMisuse = 1;
         public static int MIN_OmittedDictation = 2;
         public static int MIN_Formatting = 3;
         public static int MIN_English = 4;
         public static int MIN_Typos = 5;
         public static int MIN_Grammar = 6;
         public static int MIN_Comprehension = 7;
         public static int MIN_AbuseOfFlagging = 8;
         public static int MIN_FailureToFlag = 9;
         public static int MIN_ProtocolFailure = 10;

         /// <summary>
         /// Type codes for the HCP category, 1 to 13, paired with CAT_HCP (4). These static fields
         /// share the HCP_ prefix with the count properties further down, but they are codes, not
         /// counts.
         /// </summary>
         public static int HCP_PatientDemographics =  1;
         public static int HCP_RouteSlips = 2;
         public static int HCP_DictatorIDError = 3;
         public static int HCP_MedicalWordMisuse = 4; 
         public static int HCP_WordMisuse = 5;
         public static int HCP_DrugAndDrugDosages = 6;
         public static int HCP_LaboratoryValuesAndTestNames = 7;
         public static int HCP_TriggerWords = 8;
         public static int HCP_InaudibleBlanks = 9;
         public static int HCP_DictatorESL = 10;
         public static int HCP_PoorAudioQuality = 11;
         public static int HCP_IncompleteOrPartialDictation = 12;
         public static int HCP_SideBarconversation = 13;
        
        /// <summary>
            /// Save Event Handler for Raising save events when data is saved on scorecard
            /// </summary>
        public event EventHandler<ScoringEventArg> SaveEvent;
        /// <summary>
        /// The delegate is copied to a local first, so the null check and the call see the same
        /// value even if a subscriber detaches in between. The args carry keyName, the name the
        /// card was saved under. Only Save(SuperScoreCard, string) calls this, after the file has
        /// been written.
        /// </summary>
        protected void onRaiseSaveEvent()
        {
            EventHandler<ScoringEventArg> handler = SaveEvent;
            if (handler != null)
            {
                ScoringEventArg args = new ScoringEventArg();
                args.keyName = this.keyName;
                handler(this, args);
            }
        }

        /// <summary>
        /// Every count setter and the QA_NOTE setter set this to 1 on a real change. Save() keeps a
        /// value of 2 and otherwise forces 1 before writing, then sets 0 once all events have run;
        /// no member of this class assigns 2.
        /// </summary>
        public int IsDirty;
        /// <summary>
        /// Backing field for KeyName. Being private, it is not written by XML serialization, so a
        /// card returned by Load starts with a null key.
        /// </summary>
        private string keyName = null;
        public ScoreCard ScoreCard;
        /// <summary>
        /// Leaves ScoreCard null, as XML deserialization requires; ScoreCard must be assigned
        /// before any scoring property or getScoreCount is used, since all of them dereference it.
        /// </summary>
        public SuperScoreCard()
        {
        }
        /// <summary>
        /// Stores the reference it is given, so the setters below change that ScoreCard in place
        /// and any other holder of it sees the new counts.
        /// </summary>
        public SuperScoreCard(ScoreCard scoreCard)
        {
            ScoreCard = scoreCard;
        }

        #region scoringProperties
        //CRITICAL

        public event EventHandler Critical_MMChanged;
        /// <summary>
        /// Count for the pair (CAT_CRITICAL 1, CRI_MedicalWordMisuse 1). As in every count property
        /// below, Critical_MMChanged is not raised by the setter; only the static Save() raises it.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_MM
        {
            get { return getScoreCount(CAT_CRITICAL,CRI_MedicalWordMisuse); }
            set
            {
                // Int CompareTo returns 0 only for equal values, so this is an inequality test
                // against the current stored count. With a stored 2, assigning 2 changes nothing
                // and leaves IsDirty alone; assigning 3 sets IsDirty to 1 and updates or appends
                // the detail. Because a missing detail reads as 0, assigning 0 to a pair that has
                // no detail adds nothing.
                if(value.CompareTo(Critical_MM)!=0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_MedicalWordMisuse, value);
                }
            }
        }

        public event EventHandler Critical_DRGChanged;
        /// <summary>
        /// Count for (1, CRI_Drug 2); it reads 0 both when scoreCardDetail is null and when no
        /// detail has this pair.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_DRG
        {
            get { return getScoreCount(CAT_CRITICAL, CRI_Drug); }
            set
            {
                if (value.CompareTo(Critical_DRG) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_Drug, value);
                }
            }
        }

        public event EventHandler Critical_LVTNChanged;
        /// <summary>
        /// Count for (1, CRI_LaboratoryValueAndTestName 3), separate from HCP_LVTN, which uses (4,
        /// 7).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_LVTN
        {
            get { return getScoreCount(CAT_CRITICAL, CRI_LaboratoryValueAndTestName); }
            set
            {
                if (value.CompareTo(Critical_LVTN) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_LaboratoryValueAndTestName, value);
                }
            }
        }

        public event EventHandler Critical_ODChanged;
        /// <summary>
        /// Count for (1, CRI_OmittedDictation 4); the MAJOR and MINOR omitted-dictation counts use
        /// type 2 in their own categories.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_OD
        {
            get { return getScoreCount(CAT_CRITICAL, CRI_OmittedDictation); }
            set
            {

                if (value.CompareTo(Critical_OD) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_OmittedDictation, value);
                }
            }
        }
        public event EventHandler Critical_PATIDChanged;
        /// <summary>
        /// Count for (1, CRI_PatientID 5); the first non-zero assignment appends a new detail to
        /// the ScoreCard's array.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_PATID
        {
            get { return getScoreCount(CAT_CRITICAL, CRI_PatientID); }
            set
            {
                if (value.CompareTo(Critical_PATID) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_PatientID, value);
                }
            }
        }
        public event EventHandler Critical_PROIDChanged;
        /// <summary>
        /// Count for (1, CRI_ProviderID 6), the last of the six CRITICAL types.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Critical_PROID
        {
            get { return getScoreCount(CAT_CRITICAL, CRI_ProviderID); }
            set
            {
                if (value.CompareTo(Critical_PROID) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_CRITICAL, CRI_ProviderID, value);
                }

            }
        }
        //MAJOR
        public event EventHandler Major_MMChanged;
        /// <summary>
        /// Count for (CAT_MAJOR 2, MAJ_MedicalWordMisuse 1). It shares type 1 with Critical_MM, but
        /// the category differs, so the two counts live in separate details.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_MM
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_MedicalWordMisuse); }
            set
            {
                if (value.CompareTo(Major_MM) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_MedicalWordMisuse, value);
                }
            }
        }

        public event EventHandler Major_ODChanged;
        /// <summary>
        /// Count for (2, MAJ_OmittedDictation 2).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_OD
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_OmittedDictation); }
            set
            {
                if (value.CompareTo(Major_OD) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_OmittedDictation, value);
                }
            }
        }

        public event EventHandler Major_FORChanged;
        /// <summary>
        /// Count for (2, MAJ_Formatting 3); Minor_FOR uses the same type number under category 3.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_FOR
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_Formatting); }
            set
            {
                if (value.CompareTo(Major_FOR) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_Formatting, value);
                }
            }
        }

        public event EventHandler Major_ENGChanged;
        /// <summary>
        /// Count for (2, MAJ_English 4).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_ENG
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_English); }
            set
            {
                if (value.CompareTo(Major_ENG) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_English, value);
                }
            }
        }
        public event EventHandler Major_PATIDChanged;
        /// <summary>
        /// Count for (2, MAJ_PatientID 5), the same type number as Critical_PATID but a different
        /// detail.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_PATID
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_PatientID); }
            set
            {
                if (value.CompareTo(Major_PATID) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_PatientID, value);
                }
            }
        }
        public event EventHandler Major_PROIDChanged;
        /// <summary>
        /// Count for (2, MAJ_ProviderID 6).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_PROID
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_ProviderID); }
            set
            {
                if (value.CompareTo(Major_PROID) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_ProviderID, value);
                }
            }
        }
        public event EventHandler Major_AFChanged;
        /// <summary>
        /// Count for (2, MAJ_AbuseOfFlagging 7); in MINOR the same kind of error is type 8, so the
        /// numbers cannot be copied across categories.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_AF
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_AbuseOfFlagging); }
            set
            {
                if (value.CompareTo(Major_AF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_AbuseOfFlagging, value);
                }
            }
        }
        public event EventHandler Major_FTFChanged;
        /// <summary>
        /// Count for (2, MAJ_FailureToFlag 8).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_FTF
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_FailureToFlag); }
            set
            {
                if (value.CompareTo(Major_FTF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_FailureToFlag, value);
                }
            }
        }
        public event EventHandler Major_PFChanged;
        /// <summary>
        /// Count for (2, MAJ_ProtocolFailure 9), the last of the nine MAJOR types.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Major_PF
        {
            get { return getScoreCount(CAT_MAJOR, MAJ_ProtocolFailure); }
            set
            {
                if (value.CompareTo(Major_PF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MAJOR, MAJ_ProtocolFailure, value);
                }
            }
        }
        //MINOR
        public event EventHandler Minor_WMChanged;
        /// <summary>
        /// Count for (CAT_MINOR 3, MIN_WordMisuse 1).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_WM
        {
            get { return getScoreCount(CAT_MINOR, MIN_WordMisuse); }
            set
            {
                if (value.CompareTo(Minor_WM) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_WordMisuse, value);
                }
            }
        }

        public event EventHandler Minor_ODChanged;
        /// <summary>
        /// Count for (3, MIN_OmittedDictation 2).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_OD
        {
            get { return getScoreCount(CAT_MINOR, MIN_OmittedDictation); }
            set
            {
                if (value.CompareTo(Minor_OD) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_OmittedDictation, value);
                }
            }
        }
        public event EventHandler Minor_FORChanged;
        /// <summary>
        /// Count for (3, MIN_Formatting 3).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_FOR
        {
            get { return getScoreCount(CAT_MINOR, MIN_Formatting); }
            set
            {
                if (value.CompareTo(Minor_FOR) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_Formatting, value);
                }
            }
        }

        public event EventHandler Minor_ENGChanged;
        /// <summary>
        /// Count for (3, MIN_English 4).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_ENG
        {
            get { return getScoreCount(CAT_MINOR, MIN_English); }
            set
            {
                if (value.CompareTo(Minor_ENG) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_English, value);
                }
            }
        }
        public event EventHandler Minor_TYPChanged;
        /// <summary>
        /// Count for (3, MIN_Typos 5); type 5 under MAJOR is patient ID, which shows why the
        /// category must always be given with the type.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_TYP
        {
            get { return getScoreCount(CAT_MINOR, MIN_Typos); }
            set
            {
                if (value.CompareTo(Minor_TYP) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_Typos, value);
                }
            }
        }
        public event EventHandler Minor_GRAMChanged;
        /// <summary>
        /// Count for (3, MIN_Grammar 6).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_GRAM
        {
            get { return getScoreCount(CAT_MINOR, MIN_Grammar); }
            set
            {
                if (value.CompareTo(Minor_GRAM) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_Grammar, value);
                }
            }
        }
        public event EventHandler Minor_COMPChanged;
        /// <summary>
        /// Count for (3, MIN_Comprehension 7).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_COMP
        {
            get { return getScoreCount(CAT_MINOR, MIN_Comprehension); }
            set
            {
                if (value.CompareTo(Minor_COMP) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_Comprehension, value);
                }
            }
        }
        public event EventHandler Minor_AFChanged;
        /// <summary>
        /// Count for (3, MIN_AbuseOfFlagging 8).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_AF
        {
            get { return getScoreCount(CAT_MINOR, MIN_AbuseOfFlagging); }
            set
            {
                if (value.CompareTo(Minor_AF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_AbuseOfFlagging, value);
                }
            }
        }
        public event EventHandler Minor_FTFChanged;
        /// <summary>
        /// Count for (3, MIN_FailureToFlag 9).
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_FTF
        {
            get { return getScoreCount(CAT_MINOR, MIN_FailureToFlag); }
            set
            {
                if (value.CompareTo(Minor_FTF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_FailureToFlag, value);
                }
            }
        }
        public event EventHandler Minor_PFChanged;
        /// <summary>
        /// Count for (3, MIN_ProtocolFailure 10), the last of the ten MINOR types.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int Minor_PF
        {
            get { return getScoreCount(CAT_MINOR, MIN_ProtocolFailure); }
            set
            {
                if (value.CompareTo(Minor_PF) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_MINOR, MIN_ProtocolFailure, value);
                }
            }
        }



//HCP

        public event EventHandler HCP_PDChanged;
        /// <summary>
        /// Count for (CAT_HCP 4, HCP_PatientDemographics 1); the getter and setter pass the static
        /// code field, not this property, as the type.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public int HCP_PD
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_PatientDemographics);
            }
            set
            {
                if (value.CompareTo(HCP_PD) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_PatientDemographics, value);
                }
            }
        }

        public event EventHandler HCP_RSChanged;
         /// <summary>
         /// Count for (4, HCP_RouteSlips 2).
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_RS
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_RouteSlips);
            }
            set
            {
                if (value.CompareTo(HCP_RS) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_RouteSlips, value);
                }
            }
        }
         public event EventHandler HCP_DICIDEChanged;
          /// <summary>
          /// Count for (4, HCP_DictatorIDError 3).
          /// </summary>
          [System.Xml.Serialization.XmlIgnore]
        public int HCP_DICIDE
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_DictatorIDError);
            }
            set
            {
                if (value.CompareTo(HCP_DICIDE) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_DictatorIDError, value);
                }
            }
        }
         public event EventHandler HCP_MMChanged;
         /// <summary>
         /// Count for (4, HCP_MedicalWordMisuse 4). Here the medical-word-misuse type is 4, whereas
         /// it is 1 under CRITICAL and MAJOR.
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_MM
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_MedicalWordMisuse);
            }
            set
            {
                if (value.CompareTo(HCP_MM) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_MedicalWordMisuse, value);
                }
            }
        }
         public event EventHandler HCP_WMChanged;
          /// <summary>
          /// Count for (4, HCP_WordMisuse 5).
          /// </summary>
          [System.Xml.Serialization.XmlIgnore]
        public int HCP_WM
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_WordMisuse);
            }
            set
            {
                if (value.CompareTo(HCP_WM) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_WordMisuse, value);
                }
            }
        }
         public event EventHandler HCP_DDDOChanged;
          /// <summary>
          /// Count for (4, HCP_DrugAndDrugDosages 6).
          /// </summary>
          [System.Xml.Serialization.XmlIgnore]
        public int HCP_DDDO
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_DrugAndDrugDosages);
            }
            set
            {
                if (value.CompareTo(HCP_DDDO) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_DrugAndDrugDosages, value);
                }
            }
        }
         public event EventHandler HCP_LVTNChanged;
           /// <summary>
           /// Count for (4, HCP_LaboratoryValuesAndTestNames 7).
           /// </summary>
           [System.Xml.Serialization.XmlIgnore]
        public int HCP_LVTN
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_LaboratoryValuesAndTestNames);
            }
            set
            {
                if (value.CompareTo(HCP_LVTN) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_LaboratoryValuesAndTestNames, value);
                }
            }
        }
         public event EventHandler HCP_TWChanged;
         /// <summary>
         /// Count for (4, HCP_TriggerWords 8).
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_TW
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_TriggerWords);
            }
            set
            {
                if (value.CompareTo(HCP_TW) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_TriggerWords, value);
                }
            }
        }
         public event EventHandler HCP_IABChanged;
         /// <summary>
         /// Count for (4, HCP_InaudibleBlanks 9).
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_IAB
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_InaudibleBlanks);
            }
            set
            {
                if (value.CompareTo(HCP_IAB) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_InaudibleBlanks, value);
                }
            }
        }
         public event EventHandler HCP_DICESLChanged;
          /// <summary>
          /// Count for (4, HCP_DictatorESL 10).
          /// </summary>
          [System.Xml.Serialization.XmlIgnore]
        public int HCP_DICESL
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_DictatorESL);
            }
            set
            {
                if (value.CompareTo(HCP_DICESL) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_DictatorESL, value);
                }
            }
        }
         public event EventHandler HCP_PAQChanged;
         /// <summary>
         /// Count for (4, HCP_PoorAudioQuality 11).
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_PAQ
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_PoorAudioQuality);
            }
            set
            {
                if (value.CompareTo(HCP_PAQ) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_PoorAudioQuality, value);
                }
            }
        }
         public event EventHandler HCP_IOPDChanged;
         /// <summary>
         /// Count for (4, HCP_IncompleteOrPartialDictation 12).
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_IOPD
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_IncompleteOrPartialDictation);
            }
            set
            {
                if (value.CompareTo(HCP_IOPD) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_IncompleteOrPartialDictation, value);
                }
            }
        }
         public event EventHandler HCP_SBCChanged;
         /// <summary>
         /// Count for (4, HCP_SideBarconversation 13), the last of the thirteen HCP types.
         /// </summary>
         [System.Xml.Serialization.XmlIgnore]
        public int HCP_SBC
        {
            get
            {
                return getScoreCount(CAT_HCP, HCP_SideBarconversation);
            }
            set
            {
                if (value.CompareTo(HCP_SBC) != 0)
                {
                    IsDirty = 1;
                setScoreCount(CAT_HCP, HCP_SideBarconversation, value);
                }
            }
        }
        /// <summary>
        /// Name under which Save(SuperScoreCard) writes the file, also passed in SaveEvent args;
        /// setting it does not touch IsDirty.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public string KeyName{ 
            get{ 
                return keyName; 
            }
            set 
            { 
                keyName = value; 
            } 
        }

        public event EventHandler REQ_PassChanged;
        /// <summary>
        /// Maps ScoreCard.validRequest 1 to true. Setting true writes 1 and setting false writes 0.
        /// Any value other than 0 or 1 makes both Pass and Fail read false. Neither Pass nor Fail
        /// marks the card dirty.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool Pass
        {
            get { if (this.ScoreCard.validRequest == 1) return true; else return false; }
            set { if (value) this.ScoreCard.validRequest = 1; else this.ScoreCard.validRequest = 0; }
        }

        public event EventHandler REQ_FailChanged;
        /// <summary>
        /// Reads true only when validRequest is 0. The setter writes 0 for true and leaves
        /// validRequest as it was for false, so moving back to a passing state goes through Pass.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public bool Fail
        {
            get { if (this.ScoreCard.validRequest == 0) return true; else return false; }
            set { if (value) this.ScoreCard.validRequest = 0; }
        }
        /// <summary>
        /// The getter replaces a null note with a single space on the ScoreCard itself, so merely
        /// reading this property changes the underlying object; assigned values are discarded.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public string MT_NOTE
        {
            get {
                if (this.ScoreCard.MTScoreCardNote == null)
                    this.ScoreCard.MTScoreCardNote = " ";
                return this.ScoreCard.MTScoreCardNote; 
            }
            set {}
        }
        public event EventHandler QA_NOTEChanged;
        /// <summary>
        /// Like MT_NOTE, the getter stores "" into a null QANote, so after any read the note is
        /// never null.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public string QA_NOTE
        {
            get { 
                if (this.ScoreCard.QANote == null)
                this.ScoreCard.QANote = "";
                return this.ScoreCard.QANote; 
            }
            set {
                // String.CompareTo returns a positive result for a null argument, so while QANote
                // is still null, any non-null value counts as a change, is stored, and sets
                // IsDirty to 1.
                if (value.CompareTo(this.ScoreCard.QANote) != 0)
                {
                    IsDirty = 1;
                this.ScoreCard.QANote = value;
                }
            }
        }
        #endregion scoringProperties

        #region Load/Save

        /// <summary>
        /// Everything from the last dot in the whole path onward is removed, then only what
        /// FileUtil.GetFileName returns is kept. That name is joined to
        /// CommonApplicationData\IxneLia\LocalReports with ".score" appended, so the folder part of
        /// pathName never decides where the file is read from. The returned card has a null
        /// KeyName, because keyName is not serialized.
        /// </summary>
        public static SuperScoreCard Load(string pathName)
        {
            string pathname = pathName;
            if (pathName.LastIndexOf(".") != -1)
            {
                pathname = pathName.Remove(pathName.LastIndexOf("."));
            }

            pathname = IxneLia.SharedCode2.FileUtil.GetFileName(pathname);
            pathname = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                                      , "IxneLia\\LocalReports\\" + pathname);

            SuperScoreCard SuperScoreCard = XMLSerializer<SuperScoreCard>.Load(pathname + ".score");
            return SuperScoreCard;
        }

        /// <summary>
        /// Works only on the manager's current card and takes no arguments. A null or "0"
        /// Currentkey leaves the method without writing, raising events or changing IsDirty.
        /// </summary>
        public static void Save()
        {
            ScoreCardManger scardManager = ScoreCardManger.GetScoreCardManger();
            if (scardManager.Currentkey == null || scardManager.Currentkey == "0" /* This is a download, don't save it*/)
            {
                
            }
            else
            {
                SuperScoreCard superScoreCard = ScoreCardManger.GetScoreCardManger().ssCurrent;
                // For QAType 1 or 3 a QA comment is required. A note that is null or only
                // whitespace, since Trim leaves it empty, shows a warning and returns before
                // anything is written, so IsDirty keeps its value.
                if (superScoreCard.ScoreCard.QAType == 1 || superScoreCard.ScoreCard.QAType ==3)
                {
                    if (superScoreCard.ScoreCard.QANote == null || superScoreCard.ScoreCard.QANote.Trim().Length == 0)
                    {
                        MessageBox.Show("You must enter QA Comment for this Report. Please enter QA Comment before you continue.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }
                // The flag is set before writing so the saved XML holds 1, or 2 if it was already
                // 2; the reset to 0 below happens only after the file is written.
                if (superScoreCard.IsDirty != 2)
                {
                    superScoreCard.IsDirty = 1;
                }
                // Writes the file under KeyName and raises SaveEvent, so SaveEvent subscribers run
                // before any of the ...Changed handlers below.
                Save(superScoreCard);
                // Raises all 41 per-field events in a fixed order: six CRITICAL, nine MAJOR, ten
                // MINOR, thirteen HCP, then Pass, Fail and QA note. This happens whether or not a
                // value changed, and this is the only place they fire. Each sender is ssCurrent
                // read again from the manager, and each handler runs while IsDirty is still
                // non-zero.
                if (superScoreCard.Critical_MMChanged != null)
                    superScoreCard.Critical_MMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Critical_DRGChanged != null)
                    superScoreCard.Critical_DRGChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Critical_LVTNChanged != null)
                    superScoreCard.Critical_LVTNChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Critical_ODChanged != null)
                    superScoreCard.Critical_ODChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Critical_PATIDChanged != null)
                    superScoreCard.Critical_PATIDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Critical_PROIDChanged != null)
                    superScoreCard.Critical_PROIDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_MMChanged != null)
                    superScoreCard.Major_MMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_ODChanged != null)
                    superScoreCard.Major_ODChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_FORChanged != null)
                    superScoreCard.Major_FORChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_ENGChanged != null)
                    superScoreCard.Major_ENGChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_PATIDChanged != null)
                    superScoreCard.Major_PATIDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_PROIDChanged != null)
                    superScoreCard.Major_PROIDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_AFChanged != null)
                    superScoreCard.Major_AFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_FTFChanged != null)
                    superScoreCard.Major_FTFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Major_PFChanged != null)
                    superScoreCard.Major_PFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_WMChanged != null)
                    superScoreCard.Minor_WMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_ODChanged != null)
                    superScoreCard.Minor_ODChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_FORChanged != null)
                    superScoreCard.Minor_FORChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_ENGChanged != null)
                    superScoreCard.Minor_ENGChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_TYPChanged != null)
                    superScoreCard.Minor_TYPChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_GRAMChanged != null)
                    superScoreCard.Minor_GRAMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_COMPChanged != null)
                    superScoreCard.Minor_COMPChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_AFChanged != null)
                    superScoreCard.Minor_AFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_FTFChanged != null)
                    superScoreCard.Minor_FTFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.Minor_PFChanged != null)
                    superScoreCard.Minor_PFChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_PDChanged != null)
                    superScoreCard.HCP_PDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_RSChanged != null)
                    superScoreCard.HCP_RSChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_DICIDEChanged != null)
                    superScoreCard.HCP_DICIDEChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_MMChanged != null)
                    superScoreCard.HCP_MMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_WMChanged != null)
                    superScoreCard.HCP_WMChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_DDDOChanged != null)
                    superScoreCard.HCP_DDDOChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_LVTNChanged != null)
                    superScoreCard.HCP_LVTNChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_TWChanged != null)
                    superScoreCard.HCP_TWChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_IABChanged != null)
                    superScoreCard.HCP_IABChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_DICESLChanged != null)
                    superScoreCard.HCP_DICESLChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_PAQChanged != null)
                    superScoreCard.HCP_PAQChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_IOPDChanged != null)
                    superScoreCard.HCP_IOPDChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.HCP_SBCChanged != null)
                    superScoreCard.HCP_SBCChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.REQ_PassChanged != null)
                    superScoreCard.REQ_PassChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.REQ_FailChanged != null)
                    superScoreCard.REQ_FailChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                if (superScoreCard.QA_NOTEChanged != null)
                    superScoreCard.QA_NOTEChanged(ScoreCardManger.GetScoreCardManger().ssCurrent, new EventArgs());
                // Cleared only after every handler has returned; an exception from a handler
                // propagates out and leaves the flag set.
                superScoreCard.IsDirty = 0;
            }
        }

        /// <summary>
        /// Creates the LocalReports folder when FileUtil.FolderExists reports it missing, since the
        /// overload below writes without creating it. The path it passes is folder plus KeyName,
        /// which the overload reduces back to its file name before rebuilding the same folder path,
        /// so the file name comes from KeyName.
        /// </summary>
        public static void Save(SuperScoreCard superScoreCard)
        {
            Environment.SpecialFolder sp = Environment.SpecialFolder.CommonApplicationData;
            
            string pathfolder = Path.Combine(Environment.GetFolderPath(sp), "IxneLia\\LocalReports\\");
            string pathName = Path.Combine(Environment.GetFolderPath(sp), "IxneLia\\LocalReports\\" + superScoreCard.KeyName);
            if (!IxneLia.SharedCode2.FileUtil.FolderExists(pathfolder))
            {
                Directory.CreateDirectory(pathfolder);
            }
            Save(superScoreCard, pathName);
        }


        /// <summary>
        /// Any extension is removed first. Replace strips every occurrence of that text, so
        /// "a.xml.xml" becomes "a". Only what FileUtil.GetFileName returns is kept. The result is
        /// then placed under CommonApplicationData\IxneLia\LocalReports with ".score" appended, so
        /// for example "abc.txt" is saved as LocalReports\abc.score.
        /// </summary>
        public static void Save(SuperScoreCard superScoreCard, string pathName)
        {
            string pathname = pathName;
            string extension = null;
            if (!String.IsNullOrEmpty(pathname))
                extension = Path.GetExtension(pathname);
            if (!String.IsNullOrEmpty(extension))
                pathname = pathname.Replace(extension, "");
            // The bare name is kept separately because the combined path below always contains the
            // folder literal and so is never empty; the check before writing therefore depends on
            // filename alone.
            string filename = IxneLia.SharedCode2.FileUtil.GetFileName(pathname);
            pathname = IxneLia.SharedCode2.FileUtil.GetFileName(pathname);
            pathname = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                                      , "IxneLia\\LocalReports\\" + pathname);
            
            if (!String.IsNullOrEmpty(pathname) && !String.IsNullOrEmpty(filename))
            {
                // SaveEvent is raised only after the serializer returns. If no name remained,
                // nothing is written and no event fires; if the write throws, the event is not
                // raised.
                XMLSerializer<SuperScoreCard>.Save(superScoreCard, pathname + ".score");
                superScoreCard.onRaiseSaveEvent();
            }
        }

        #endregion

        #region scoring
        /// <summary>
        /// Scans every detail without stopping, so when two details share the pair, the count of
        /// the last one wins. A null array or no match gives 0. With details [(1, 2, count 3)],
        /// asking for (1, 2) returns 3 and asking for (2, 2) returns 0.
        /// </summary>
        public int getScoreCount(int errorCategory, int errorType)
        {
            int count = 0;
            if (this.ScoreCard.scoreCardDetail == null)
                return 0;
            foreach (ScoreCardDetail s in this.ScoreCard.scoreCardDetail)
            {
                if (s.errorType == errorType && s.errorCategory == errorCategory)
                {
                    count = s.count;
                }
            }

            return count;
        }
        /// <summary>
        /// A null array becomes a one-element array holding the new detail. Otherwise every
        /// matching detail gets the count, with no early exit, so duplicates stay equal. When
        /// nothing matches, the array is copied to a list, extended and replaced by a new array:
        /// [(1, 1, 2)] set to (3, 5, 4) becomes [(1, 1, 2), (3, 5, 4)], and a reference to the old
        /// array does not see the addition.
        /// </summary>
        private void setScoreCount(int errorCategory, int errorType, int errCount)
        {
            if (this.ScoreCard.scoreCardDetail == null)
            {
                this.ScoreCard.scoreCardDetail = new ScoreCardDetail[1];
                this.ScoreCard.scoreCardDetail[0] = newDetail(errorCategory, errorType, errCount);
            }
            else
            {
                bool itemFound = false;
                foreach (ScoreCardDetail s in this.ScoreCard.scoreCardDetail)
                {
                    if (s.errorType == errorType && s.errorCategory == errorCategory)
                    {
                        s.count = errCount;
                        itemFound = true;
                    }
                }
                if (!itemFound)
                {
                    List<ScoreCardDetail> scardList = this.ScoreCard.scoreCardDetail.ToList<ScoreCardDetail>();
                    scardList.Add(newDetail(errorCategory, errorType, errCount));
                    this.ScoreCard.scoreCardDetail = scardList.ToArray();
                }
            }
        }

        /// <summary>
        /// Works on the caller's list in place and returns that same instance. It stops at the
        /// first detail with the pair and appends a new detail when none matches, so calling it
        /// twice with the same pair never creates a duplicate.
        /// </summary>
        public static List<ScoreCardDetail> setScoreCount(int errorCategory, int errorType, int count, List<ScoreCardDetail> scoreCardDetailList)
        {
            List<ScoreCardDetail> scList = scoreCardDetailList;
            bool itemFound = false;
            if (scList != null)
            {
                foreach (ScoreCardDetail s in scList)
                {
                    if (s.errorType == errorType && s.errorCategory == errorCategory)
                    {
                        s.count = count;
                        itemFound = true;
                        break;
                    }
                }
            }
            if (!itemFound)
            {
                scList.Add(newDetail(errorCategory, errorType, count));
            }
            return scList;
        }

        /// <summary>
        /// Builds a detail with count, type and category filled in. Both setScoreCount overloads
        /// pass category before type, matching this parameter order.
        /// </summary>
        private static ScoreCardDetail newDetail(int errorCategory, int errorType, int count)
        {
            ScoreCardDetail s = new ScoreCardDetail();
            s.count = count;
            s.errorType = errorType;
            s.errorCategory = errorCategory;
            return s;
        }

        #endregion
    }
}
