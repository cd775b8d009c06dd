/*
 * Holds a warning as three values: a text body, a message and a CoreWarningType. The two
 * constructors set all three fields, and the shorter one gives the type the value Warning. After
 * construction the message is read-only and can be read under two property names. The text body
 * and the type can be replaced later through their setters.
 */
using System;

namespace ALDEFEN.CBEEngine.GENERAL
{
    public partial class Warning
    {
        #region --CONSTRUCTOR--

        /// <summary>
        /// Without a type argument the warning gets the type Warning.
        /// </summary>
        public Warning(String warningtextbody, String warningmessage)
        {
            _warningtextbody = warningtextbody;
            _warningmessage = warningmessage;
            _warningtype = CoreWarningType.Warning;
        }

        public Warning(String warningtextbody, String warningmessage, CoreWarningType warningtype)
        {
            _warningtextbody = warningtextbody;
            _warningmessage = warningmessage;
            _warningtype = warningtype;
        }
        #endregion

        #region --METHODS--

        #endregion

        #region --PROPERTIES--

        public String WarningMessage
        {
            #region getter
            get
            {

                    return _warningmessage;

            }
            #endregion
        }

        /// <summary>
        /// Returns the same field as WarningMessage, so the two names are interchangeable.
        /// </summary>
        public String Message
        {
            #region getter
            get
            {
                    return _warningmessage;

            }
            #endregion
        }

        /// <summary>
        /// Despite its name, this reads the current text body, so it returns any value assigned
        /// later through WarningTextBody rather than the one given at construction.
        /// </summary>
        public String DefaultWarningTextBody
        {
            #region getter
            get
            {
                    return _warningtextbody;

            }
            #endregion
        }

        public String WarningTextBody
        {
            #region getter
            get
            {
                    return _warningtextbody;

            }
            #endregion
            #region setter
            // Stores the value without any check, and DefaultWarningTextBody returns it from then
            // on.
            set
            {
                
                    this._warningtextbody = value;
                
            }
            #endregion
        }

        public CoreWarningType WarningType
        {
            #region getter
            get
            {
                    return _warningtype;

            }
            #endregion
            #region setter
            set
            {

                this._warningtype = value;

            }
            #endregion
        }

        #endregion

        #region --FIELDS--

        private String _warningtextbody;
        /// <summary>
        /// Written only in the constructors, since no setter touches it.
        /// </summary>
        private String _warningmessage;
        private CoreWarningType _warningtype;

        #endregion
    }
}
