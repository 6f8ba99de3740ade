-- miscdb\Pincodes.mdb: one table per range of the first two PIN digits, named as Get_PincodeTbl
-- (modFunction3.ErrorRowsAndPincodeList) returns them; read by modFunction3.PincodeLookup / modFunction3.SavePathsAndDscChecks. The PIN data is not shipped.
CREATE TABLE VersionDetails (versionKey TEXT);
CREATE TABLE [11-17] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [18-21] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [22] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [23-24] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [25-27] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [28-32] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [33-38] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [39-42] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [43-45] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [46-48] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [49-50] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [51-56] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [57-60] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [61-63] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [64-72] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [73-75] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [76-77] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [78-79] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [80-82] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
CREATE TABLE [83-85] (pin_cd TEXT, locality_cd TEXT, [Locality name] TEXT, post_office_cd TEXT, [Post Office name] TEXT, district_cd TEXT, district_name TEXT, state_cd TEXT, [state name] TEXT);
