/*
 * Represents one customer record as a CSLA business object. Its eleven string fields are exposed
 * through properties that check CSLA read/write permission and report real changes. Each field has
 * a length rule checked through ValidationManager, and the object's validity and dirtiness also
 * take in its child orders collection. Static factory and delete methods first check the current
 * user's roles, then go through the CSLA DataPortal, passing the customer key in a private
 * Criteria object. Deletion reaches DataPortal_Delete, which hands the key to the data layer.
 */
using System;
using Csla;
using Csla.Validation;
using FenteDor.Services;

namespace CNorthwindTierDemo.BusinessLayer
{
    /// <summary>
    /// Marked serializable so the CSLA data portal can carry the object, including its orders
    /// collection, between tiers.
    /// </summary>
    [Serializable]
    public class BLCustomers : BusinessBase<BLCustomers>
    {
        #region Fields
        // Define the domain objects related to this object.
        CustomersOrdersCollection mOrdersCollection = CustomersOrdersCollection.NewCollection();
        // Define all private fields.
        private string mCustomerID = string.Empty;
        /// <summary>
        /// All fields start as empty strings rather than null, so a freshly created object returns
        /// empty text from every getter and its length rules start from an empty value.
        /// </summary>
        private string mCompanyName = string.Empty;
        private string mContactName = string.Empty;
        private string mContactTitle = string.Empty;
        private string mAddress = string.Empty;
        private string mCity = string.Empty;
        private string mRegion = string.Empty;
        private string mPostalCode = string.Empty;
        private string mCountry = string.Empty;
        private string mPhone = string.Empty;
        private string mFax = string.Empty;
        #endregion

        #region Properties
        // Define all properties within here.
        public string CustomerID
        {
            get
            {
                // Passing true makes CSLA throw a security exception when the current user may not
                // read this property, instead of returning false for the caller to check.
                CanReadProperty(true);

                return mCustomerID;
            }
            set
            {
                CanWriteProperty(true);
                // The value is compared first, so PropertyHasChanged only runs on a real change.
                // PropertyHasChanged marks the object dirty, reruns the rules registered for this
                // property and raises change notification. Assigning "Berlin" to a City that
                // already holds "Berlin" leaves IsDirty as it was.
                if (mCustomerID != value)
                {
                    mCustomerID = value;
                    PropertyHasChanged();
                }
            }
        }
        /// <summary>
        /// CompanyName and every property after it repeat the CustomerID pattern: a permission
        /// check, then a compare, assign and PropertyHasChanged.
        /// </summary>
        public string CompanyName
        {
            get
            {
                CanReadProperty(true);

                return mCompanyName;
            }
            set
            {
                CanWriteProperty(true);
                if (mCompanyName != value)
                {
                    mCompanyName = value;
                    PropertyHasChanged();
                }
            }
        }
        public string ContactName
        {
            get
            {
                CanReadProperty(true);

                return mContactName;
            }
            set
            {
                CanWriteProperty(true);
                if (mContactName != value)
                {
                    mContactName = value;
                    PropertyHasChanged();
                }
            }
        }
        public string ContactTitle
        {
            get
            {
                CanReadProperty(true);

                return mContactTitle;
            }
            set
            {
                CanWriteProperty(true);
                if (mContactTitle != value)
                {
                    mContactTitle = value;
                    PropertyHasChanged();
                }
            }
        }
        public string Address
        {
            get
            {
                CanReadProperty(true);

                return mAddress;
            }
            set
            {
                CanWriteProperty(true);
                if (mAddress != value)
                {
                    mAddress = value;
                    PropertyHasChanged();
                }
            }
        }
        public string City
        {
            get
            {
                CanReadProperty(true);

                return mCity;
            }
            set
            {
                CanWriteProperty(true);
                if (mCity != value)
                {
                    mCity = value;
                    PropertyHasChanged();
                }
            }
        }
        public string Region
        {
            get
            {
                CanReadProperty(true);

                return mRegion;
            }
            set
            {
                CanWriteProperty(true);
                if (mRegion != value)
                {
                    mRegion = value;
                    PropertyHasChanged();
                }
            }
        }
        public string PostalCode
        {
            get
            {
                CanReadProperty(true);

                return mPostalCode;
            }
            set
            {
                CanWriteProperty(true);
                if (mPostalCode != value)
                {
                    mPostalCode = value;
                    PropertyHasChanged();
                }
            }
        }
        public string Country
        {
            get
            {
                CanReadProperty(true);

                return mCountry;
            }
            set
            {
                CanWriteProperty(true);
                if (mCountry != value)
                {
                    mCountry = value;
                    PropertyHasChanged();
                }
            }
        }
        public string Phone
        {
            get
            {
                CanReadProperty(true);

                return mPhone;
            }
            set
            {
                CanWriteProperty(true);
                if (mPhone != value)
                {
                    mPhone = value;
                    PropertyHasChanged();
                }
            }
        }
        public string Fax
        {
            get
            {
                CanReadProperty(true);

                return mFax;
            }
            set
            {
                CanWriteProperty(true);
                if (mFax != value)
                {
                    mFax = value;
                    PropertyHasChanged();
                }
            }
        }
        #endregion

        #region Public Methods
		// Define all collection methods for collections that are visible from outside.
		public CustomersOrdersCollection OrdersCollection
        {
            // Returns the same collection instance on every call, so callers add, edit or remove
            // orders on it directly. This getter makes no permission check, unlike the scalar
            // properties.
            get { return mOrdersCollection; }
        }
        #endregion

        #region Common for all Child Objects
        public override bool IsValid
        {
            // The customer counts as valid only when its own rules and the orders collection both
            // pass. If every field fits its limit but one order breaks a rule, this returns false
            // and CSLA will refuse to save.
            get { return base.IsValid && OrdersCollection.IsValid; }
        }
        public override bool IsDirty
        {
            // Either side being dirty makes the whole object dirty. Editing only an order still
            // marks the customer as needing a save.
            get { return base.IsDirty || OrdersCollection.IsDirty; }
        }
        #endregion

        #region Helper Methods
        /// <summary>
        /// A serializable carrier for the customer key, sent with the data portal request so the
        /// server side knows which record to act on. The key is set once in the constructor and
        /// only read afterwards.
        /// </summary>
        [Serializable()]
        private class Criteria
        {

            private string mCustomerID;
            public string CustomerID
            {
                get { return mCustomerID; }
            }
            public Criteria(string CustomerID)

            {
                mCustomerID = CustomerID;
            }
        }

        /// <summary>
        /// CSLA uses this value as the object's identity in BusinessBase equality and hashing. Two
        /// instances holding the same CustomerID are treated as the same object.
        /// </summary>
        protected override object GetIdValue()
        {
            return mCustomerID;
        }
        #endregion

        #region Business Rules
        protected override void AddBusinessRules()
        {
            // Each rule is tied to a property by its name string, and PropertyHasChanged reruns
            // rules by that name. The string must match the property name exactly, or a rule will
            // not run when its property changes.
            ValidationRules.AddRule<BLCustomers>(ValidateCustomerID<BLCustomers>, "CustomerID");
            ValidationRules.AddRule<BLCustomers>(ValidateCompanyName<BLCustomers>, "CompanyName");
            ValidationRules.AddRule<BLCustomers>(ValidateContactName<BLCustomers>, "ContactName");
            ValidationRules.AddRule<BLCustomers>(ValidateContactTitle<BLCustomers>, "ContactTitle");
            ValidationRules.AddRule<BLCustomers>(ValidateAddress<BLCustomers>, "Address");
            ValidationRules.AddRule<BLCustomers>(ValidateCity<BLCustomers>, "City");
            ValidationRules.AddRule<BLCustomers>(ValidateRegion<BLCustomers>, "Region");
            ValidationRules.AddRule<BLCustomers>(ValidatePostalCode<BLCustomers>, "PostalCode");
            ValidationRules.AddRule<BLCustomers>(ValidateCountry<BLCustomers>, "Country");
            ValidationRules.AddRule<BLCustomers>(ValidatePhone<BLCustomers>, "Phone");
            ValidationRules.AddRule<BLCustomers>(ValidateFax<BLCustomers>, "Fax");
        }
        /// <summary>
        /// Check if CustomerID is <= 5
        /// </summary>
        private static bool ValidateCustomerID<T>(T target, RuleArgs e) where T : BLCustomers
        {
            // The rule reads the private field rather than the property, so validation does not go
            // through the CanReadProperty check. A 6-character CustomerID exceeds the limit of 5:
            // Description is set, false is returned, CSLA records a broken rule and IsValid
            // becomes false.
            if (!ValidationManager.IsMaxLength(target.mCustomerID, 5))
            {
                e.Description = "CustomerID column length must be less  5";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if CompanyName is <= 40
        /// </summary>
        private static bool ValidateCompanyName<T>(T target, RuleArgs e) where T : BLCustomers
        {
            // When the check fails, the text placed in e.Description becomes the broken-rule
            // message shown for CompanyName. Returning true clears any earlier break for this
            // rule.
            if (!ValidationManager.IsMaxLength(target.mCompanyName, 40))
            {
                e.Description = "CompanyName column length must be less  40";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if ContactName is <= 30
        /// </summary>
        private static bool ValidateContactName<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mContactName, 30))
            {
                e.Description = "ContactName column length must be less  30";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if ContactTitle is <= 30
        /// </summary>
        private static bool ValidateContactTitle<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mContactTitle, 30))
            {
                e.Description = "ContactTitle column length must be less  30";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if Address is <= 60
        /// </summary>
        private static bool ValidateAddress<T>(T target, RuleArgs e) where T : BLCustomers
        {
            // Address has the widest limit of these fields, 60. Only this rule's own result
            // decides whether Address appears in the broken rules.
            if (!ValidationManager.IsMaxLength(target.mAddress, 60))
            {
                e.Description = "Address column length must be less  60";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if City is <= 15
        /// </summary>
        private static bool ValidateCity<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mCity, 15))
            {
                e.Description = "City column length must be less  15";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if Region is <= 15
        /// </summary>
        private static bool ValidateRegion<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mRegion, 15))
            {
                e.Description = "Region column length must be less  15";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if PostalCode is <= 10
        /// </summary>
        private static bool ValidatePostalCode<T>(T target, RuleArgs e) where T : BLCustomers
        {
            // PostalCode is checked as text only; its content is not checked, just its length
            // against 10.
            if (!ValidationManager.IsMaxLength(target.mPostalCode, 10))
            {
                e.Description = "PostalCode column length must be less  10";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if Country is <= 15
        /// </summary>
        private static bool ValidateCountry<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mCountry, 15))
            {
                e.Description = "Country column length must be less  15";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if Phone is <= 24
        /// </summary>
        private static bool ValidatePhone<T>(T target, RuleArgs e) where T : BLCustomers
        {
            // Phone and Fax share a limit of 24 but are separate rules, so each can break on its
            // own.
            if (!ValidationManager.IsMaxLength(target.mPhone, 24))
            {
                e.Description = "Phone column length must be less  24";
                return false;
            }
            return true;
        }
        /// <summary>
        /// Check if Fax is <= 24
        /// </summary>
        private static bool ValidateFax<T>(T target, RuleArgs e) where T : BLCustomers
        {
            if (!ValidationManager.IsMaxLength(target.mFax, 24))
            {
                e.Description = "Fax column length must be less  24";
                return false;
            }
            return true;
        }
        #endregion

        #region Authorization Rules
        /// <summary>
        ///  Used to decide if a user is authorized to insert 
        ///  a object.
        /// </summary>
        public static bool CanAddObject()
        {
            // ApplicationContext.User is the principal CSLA holds for the current context. Adding,
            // editing and deleting all depend on this same role name, so the literal must match
            // how roles are assigned to users.
            if (ApplicationContext.User.IsInRole("DATENT")) {
                // Yes to have DATENT privileges
                return true;
            }
            else {
                // No to have DATENT privileges
                return false;
            }
        }
        /// <summary>
        ///  Used to decide if a user is authorized to update a 
        /// given object.
        /// </summary>

        public static bool CanEditObject()
        {
            // Editing uses exactly the same rule as adding: a user with DATENT may do both, and a
            // user without it may do neither.
            if (ApplicationContext.User.IsInRole("DATENT")) {
                // Yes to have DATENT privileges
                return true;
            }
            else {
                // No to have DATENT privileges
                return false;
            }
        }
        /// <summary>
        ///  Used to decide if a user is authorized to delete 
        ///  a given object.
        /// </summary>
        public static bool CanDeleteObject()
        {
            if (ApplicationContext.User.IsInRole("DATENT")) {
                // Yes to have DATENT privileges
                return true;
            }
            else {
                // No to have DATENT privileges
                return false;
            }
        }
        public static bool CanGetObject()
        {
            // Reading is the only action open to two roles. A user holding just BROWSE can fetch a
            // customer, but CanAddObject and CanDeleteObject return false for that user.
            if (ApplicationContext.User.IsInRole("DATENT")) {
                return true;
            }
            else if (ApplicationContext.User.IsInRole("BROWSE")) {
                return true;
            }
            else {
                return false;
            }
        }
        #endregion

        #region Data Access Methods

        public static BLCustomers NewRecord()
        {
            // The permission check happens before any data portal call, so an unauthorized caller
            // gets a SecurityException without a round trip.
            if (!CanAddObject())
            {
                throw new System.Security.SecurityException("User not authorized to add data");
            }
            // The data portal constructs the new object and returns it to the caller.
            return Csla.DataPortal.Create<BLCustomers>();
        }
        public static BLCustomers GetRecord(string CustomerID)
        {
            if (!CanGetObject())
            {
                throw new System.Security.SecurityException("User not authorized to view a data");
            }
            // The key goes into Criteria as given, with no null or length check here. The data
            // portal uses the Criteria to fetch and return the loaded object.
            return Csla.DataPortal.Fetch<BLCustomers>(new Criteria(CustomerID));
        }
        public static void DeleteRecord(string CustomerID)
        {
            if (!CanDeleteObject())
            {
                throw new System.Security.SecurityException("User not authorized to delete data");
            }
            // Deletion works by key alone: no customer object is loaded first. The portal routes
            // this Criteria to DataPortal_Delete.
            Csla.DataPortal.Delete(new Criteria(CustomerID));
        }
        #endregion

        #region Data Access - Delete

        /// <summary>
        /// Although private, this method is invoked by the CSLA data portal, which matches it by
        /// its Criteria parameter type. It passes the key straight to the data layer and changes no
        /// state on any object.
        /// </summary>
        private void DataPortal_Delete(Criteria criteria)
        {
            CNorthwindTierDemo.DataLayer.DLCustomers.DeleteRecord(criteria.CustomerID);
        }
        
        #endregion
    }
}
