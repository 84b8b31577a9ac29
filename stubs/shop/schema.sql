-- Replacement for the online shop: its MySQL database in the plainest form, with only the tables
-- and columns the program's SQL and the replacement API server (stubs/shop/ShopServer) read and write.
-- Ids are BINARY(16) (the program reads them with hex() and writes them with unhex()).
-- Load (MariaDB on 127.0.0.1:3306, as root through the socket):  sudo bash stubs/shop/setup.sh
--   creates database `shop`, user shop/shop, and loads this file and data.sql.
-- Start the API server:  mono stubs/shop/ShopServer/bin/Debug/net48/ShopServer.exe [port]  (see Program.vb)

SET NAMES utf8mb4;

CREATE TABLE locale (id BINARY(16) PRIMARY KEY, code VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE language (id BINARY(16) PRIMARY KEY, name VARCHAR(50), locale_id BINARY(16), parent_id BINARY(16),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE currency (id BINARY(16) PRIMARY KEY, iso_code CHAR(3), factor DOUBLE, symbol VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE tax (id BINARY(16) PRIMARY KEY, tax_rate DECIMAL(10,3), name VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE rule (id BINARY(16) PRIMARY KEY, name VARCHAR(500), priority INT, module_types JSON, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE sales_channel (id BINARY(16) PRIMARY KEY, language_id BINARY(16), currency_id BINARY(16), customer_group_id BINARY(16),
  navigation_category_id BINARY(16), footer_category_id BINARY(16), service_category_id BINARY(16), active TINYINT(1),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE sales_channel_translation (sales_channel_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (sales_channel_id, language_id));
CREATE TABLE customer_group (id BINARY(16) PRIMARY KEY, display_gross TINYINT(1), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE customer_group_translation (customer_group_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (customer_group_id, language_id));
CREATE TABLE salutation (id BINARY(16) PRIMARY KEY, salutation_key VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE salutation_translation (salutation_id BINARY(16), language_id BINARY(16), display_name VARCHAR(255), letter_name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (salutation_id, language_id));
CREATE TABLE country (id BINARY(16) PRIMARY KEY, iso VARCHAR(255), iso3 VARCHAR(255), active TINYINT(1), is_eu TINYINT(1), position INT,
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE country_translation (country_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (country_id, language_id));
CREATE TABLE country_state (id BINARY(16) PRIMARY KEY, country_id BINARY(16), short_code VARCHAR(255), active TINYINT(1),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE country_state_translation (country_state_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (country_state_id, language_id));
CREATE TABLE state_machine (id BINARY(16) PRIMARY KEY, technical_name VARCHAR(255), initial_state_id BINARY(16),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE state_machine_state (id BINARY(16) PRIMARY KEY, technical_name VARCHAR(255), state_machine_id BINARY(16),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE state_machine_state_translation (state_machine_state_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (state_machine_state_id, language_id));
CREATE TABLE payment_method (id BINARY(16) PRIMARY KEY, active TINYINT(1), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE payment_method_translation (payment_method_id BINARY(16), language_id BINARY(16), name VARCHAR(255), description MEDIUMTEXT,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (payment_method_id, language_id));
CREATE TABLE shipping_method (id BINARY(16) PRIMARY KEY, active TINYINT(1), delivery_time_id BINARY(16), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE shipping_method_translation (shipping_method_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (shipping_method_id, language_id));
CREATE TABLE delivery_time (id BINARY(16) PRIMARY KEY, min INT, max INT, unit VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE delivery_time_translation (delivery_time_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (delivery_time_id, language_id));
CREATE TABLE unit (id BINARY(16) PRIMARY KEY, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE unit_translation (unit_id BINARY(16), language_id BINARY(16), short_code VARCHAR(255), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (unit_id, language_id));
CREATE TABLE system_config (id BINARY(16) PRIMARY KEY, configuration_key VARCHAR(255), configuration_value JSON, sales_channel_id BINARY(16),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE `user` (id BINARY(16) PRIMARY KEY, username VARCHAR(255) UNIQUE, password VARCHAR(255), first_name VARCHAR(255), last_name VARCHAR(255),
  email VARCHAR(255), active TINYINT(1), admin TINYINT(1), locale_id BINARY(16), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE user_access_key (id BINARY(16) PRIMARY KEY, user_id BINARY(16), access_key VARCHAR(255), secret_access_key VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3));

CREATE TABLE customer (id BINARY(16) PRIMARY KEY, customer_group_id BINARY(16), default_payment_method_id BINARY(16), sales_channel_id BINARY(16),
  language_id BINARY(16), default_billing_address_id BINARY(16), default_shipping_address_id BINARY(16), customer_number VARCHAR(255),
  salutation_id BINARY(16), first_name VARCHAR(255), last_name VARCHAR(255), company VARCHAR(255), email VARCHAR(254), title VARCHAR(255),
  vat_ids JSON, active TINYINT(1), guest TINYINT(1), first_login DATETIME(3), last_login DATETIME(3), birthday DATE, custom_fields JSON,
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE customer_address (id BINARY(16) PRIMARY KEY, customer_id BINARY(16), country_id BINARY(16), country_state_id BINARY(16),
  salutation_id BINARY(16), company VARCHAR(255), department VARCHAR(255), title VARCHAR(255), first_name VARCHAR(255), last_name VARCHAR(255),
  street VARCHAR(255), zipcode VARCHAR(50), city VARCHAR(70), phone_number VARCHAR(40), additional_address_line1 VARCHAR(255),
  additional_address_line2 VARCHAR(255), custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3));

CREATE TABLE `order` (id BINARY(16), version_id BINARY(16), state_id BINARY(16), order_number VARCHAR(64), currency_id BINARY(16),
  language_id BINARY(16), currency_factor DOUBLE, sales_channel_id BINARY(16), billing_address_id BINARY(16), billing_address_version_id BINARY(16),
  primary_order_transaction_id BINARY(16), primary_order_transaction_version_id BINARY(16), order_date_time DATETIME(3), order_date DATE,
  price JSON, amount_total DOUBLE, amount_net DOUBLE, position_price DOUBLE, tax_status VARCHAR(255), shipping_costs JSON, shipping_total DOUBLE,
  deep_link_code VARCHAR(32), customer_comment LONGTEXT, custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3),
  PRIMARY KEY (id, version_id));
CREATE TABLE order_customer (id BINARY(16), version_id BINARY(16), customer_id BINARY(16), order_id BINARY(16), order_version_id BINARY(16),
  email VARCHAR(254), salutation_id BINARY(16), first_name VARCHAR(255), last_name VARCHAR(255), company VARCHAR(255), title VARCHAR(255),
  customer_number VARCHAR(255), vat_ids JSON, remote_address VARCHAR(255), custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3),
  PRIMARY KEY (id, version_id));
CREATE TABLE order_address (id BINARY(16), version_id BINARY(16), country_id BINARY(16), country_state_id BINARY(16), order_id BINARY(16),
  order_version_id BINARY(16), salutation_id BINARY(16), first_name VARCHAR(255), last_name VARCHAR(255), street VARCHAR(255),
  zipcode VARCHAR(50), city VARCHAR(70), company VARCHAR(255), department VARCHAR(255), title VARCHAR(255), phone_number VARCHAR(40),
  additional_address_line1 VARCHAR(255), additional_address_line2 VARCHAR(255), vat_id VARCHAR(50), custom_fields JSON,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE order_delivery (id BINARY(16), version_id BINARY(16), order_id BINARY(16), order_version_id BINARY(16), state_id BINARY(16),
  shipping_order_address_id BINARY(16), shipping_order_address_version_id BINARY(16), shipping_method_id BINARY(16), tracking_codes JSON,
  shipping_date_earliest DATE, shipping_date_latest DATE, shipping_costs JSON, position INT, custom_fields JSON,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE order_transaction (id BINARY(16), version_id BINARY(16), order_id BINARY(16), order_version_id BINARY(16), state_id BINARY(16),
  payment_method_id BINARY(16), amount JSON, custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE order_line_item (id BINARY(16), version_id BINARY(16), order_id BINARY(16), order_version_id BINARY(16), parent_id BINARY(16),
  parent_version_id BINARY(16), product_id BINARY(16), product_version_id BINARY(16), identifier VARCHAR(255), referenced_id VARCHAR(255),
  label VARCHAR(255), description MEDIUMTEXT, quantity INT, unit_price DOUBLE, total_price DOUBLE, type VARCHAR(255), payload JSON, price JSON,
  price_definition JSON, removable TINYINT(1), stackable TINYINT(1), good TINYINT(1), position INT, custom_fields JSON,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE document_type (id BINARY(16) PRIMARY KEY, technical_name VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE document (id BINARY(16) PRIMARY KEY, document_type_id BINARY(16), referenced_document_id BINARY(16), order_id BINARY(16),
  order_version_id BINARY(16), document_number VARCHAR(255), config JSON, sent TINYINT(1) DEFAULT 0, static TINYINT(1), deep_link_code VARCHAR(32),
  document_media_file_id BINARY(16), custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3));

CREATE TABLE product (id BINARY(16), version_id BINARY(16), parent_id BINARY(16), parent_version_id BINARY(16),
  product_manufacturer_id BINARY(16), product_manufacturer_version_id BINARY(16), unit_id BINARY(16), tax_id BINARY(16),
  product_media_id BINARY(16), delivery_time_id BINARY(16), canonical_product_id BINARY(16), cms_page_id BINARY(16),
  product_feature_set_id BINARY(16), main_variant_id BINARY(16), product_number VARCHAR(64), stock INT, available_stock INT,
  available TINYINT(1), restock_time INT, active TINYINT(1), is_closeout TINYINT(1), purchase_steps INT, min_purchase INT, max_purchase INT,
  purchase_unit DECIMAL(11,4), reference_unit DECIMAL(10,3), shipping_free TINYINT(1), mark_as_topseller TINYINT(1), weight DECIMAL(15,6),
  width DECIMAL(15,6), height DECIMAL(15,6), length DECIMAL(15,6), release_date DATETIME(3), ean VARCHAR(255), manufacturer_number VARCHAR(255),
  price JSON, purchase_prices JSON, category_ids JSON, category_tree JSON, property_ids JSON, option_ids JSON, tag_ids JSON,
  variant_listing_config JSON, cheapest_price LONGTEXT, child_count INT, display_group VARCHAR(50),
  manufacturer BINARY(16), tax BINARY(16), deliveryTime BINARY(16), canonicalProduct BINARY(16), cmsPage BINARY(16), unit BINARY(16),
  featureSet BINARY(16), categories BINARY(16), crossSellings BINARY(16), customFieldSets BINARY(16), media BINARY(16), prices BINARY(16),
  properties BINARY(16), tags BINARY(16), translations BINARY(16), visibilities BINARY(16),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id), UNIQUE KEY (product_number, version_id));
CREATE TABLE product_translation (product_id BINARY(16), product_version_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  keywords MEDIUMTEXT, description MEDIUMTEXT, meta_title VARCHAR(255), meta_description VARCHAR(255), pack_unit VARCHAR(255),
  custom_search_keywords JSON, custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3),
  PRIMARY KEY (product_id, product_version_id, language_id));
CREATE TABLE product_category (product_id BINARY(16), product_version_id BINARY(16), category_id BINARY(16), category_version_id BINARY(16),
  PRIMARY KEY (product_id, product_version_id, category_id, category_version_id));
CREATE TABLE product_category_tree (product_id BINARY(16), product_version_id BINARY(16), category_id BINARY(16), category_version_id BINARY(16),
  PRIMARY KEY (product_id, product_version_id, category_id, category_version_id));
CREATE TABLE product_visibility (id BINARY(16) PRIMARY KEY, product_id BINARY(16), product_version_id BINARY(16), sales_channel_id BINARY(16),
  visibility INT, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE product_media (id BINARY(16), version_id BINARY(16), product_id BINARY(16), product_version_id BINARY(16), media_id BINARY(16),
  position INT, created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE product_price (id BINARY(16), version_id BINARY(16), rule_id BINARY(16), product_id BINARY(16), product_version_id BINARY(16),
  price JSON, quantity_start INT, quantity_end INT, custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE product_property (product_id BINARY(16), product_version_id BINARY(16), property_group_option_id BINARY(16),
  PRIMARY KEY (product_id, product_version_id, property_group_option_id));
CREATE TABLE product_option (product_id BINARY(16), product_version_id BINARY(16), property_group_option_id BINARY(16),
  PRIMARY KEY (product_id, product_version_id, property_group_option_id));
CREATE TABLE product_configurator_setting (id BINARY(16), version_id BINARY(16), product_id BINARY(16), product_version_id BINARY(16),
  property_group_option_id BINARY(16), position INT, created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE product_cross_selling (id BINARY(16) PRIMARY KEY, product_id BINARY(16), product_version_id BINARY(16), position INT,
  sort_by VARCHAR(255), sort_direction VARCHAR(255), type VARCHAR(255), active TINYINT(1), `limit` INT, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE product_cross_selling_translation (product_cross_selling_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (product_cross_selling_id, language_id));
CREATE TABLE product_cross_selling_assigned_products (id BINARY(16) PRIMARY KEY, cross_selling_id BINARY(16), product_id BINARY(16),
  product_version_id BINARY(16), position INT, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE product_manufacturer (id BINARY(16), version_id BINARY(16), media_id BINARY(16), link VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE product_manufacturer_translation (product_manufacturer_id BINARY(16), product_manufacturer_version_id BINARY(16),
  language_id BINARY(16), name VARCHAR(255), description MEDIUMTEXT, custom_fields JSON, created_at DATETIME(3), updated_at DATETIME(3),
  PRIMARY KEY (product_manufacturer_id, product_manufacturer_version_id, language_id));
CREATE TABLE product_feature_set (id BINARY(16) PRIMARY KEY, created_at DATETIME(3), updated_at DATETIME(3));

CREATE TABLE category (id BINARY(16), version_id BINARY(16), parent_id BINARY(16), parent_version_id BINARY(16), after_category_id BINARY(16),
  after_category_version_id BINARY(16), media_id BINARY(16), cms_page_id BINARY(16), path LONGTEXT, level INT, active TINYINT(1),
  child_count INT DEFAULT 0, visible TINYINT(1), type VARCHAR(32), display_nested_products TINYINT(1), product_assignment_type VARCHAR(32),
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (id, version_id));
CREATE TABLE category_translation (category_id BINARY(16), category_version_id BINARY(16), language_id BINARY(16), name VARCHAR(255),
  breadcrumb JSON, meta_title VARCHAR(255), meta_description VARCHAR(255), keywords MEDIUMTEXT, description MEDIUMTEXT, custom_fields JSON,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (category_id, category_version_id, language_id));
CREATE TABLE cms_page (id BINARY(16) PRIMARY KEY, type VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE cms_page_translation (cms_page_id BINARY(16), language_id BINARY(16), name VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3),
  PRIMARY KEY (cms_page_id, language_id));

CREATE TABLE media_default_folder (id BINARY(16) PRIMARY KEY, entity VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE media_folder (id BINARY(16) PRIMARY KEY, parent_id BINARY(16), default_folder_id BINARY(16), name VARCHAR(255),
  created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE media (id BINARY(16) PRIMARY KEY, user_id BINARY(16), media_folder_id BINARY(16), mime_type VARCHAR(255), file_extension VARCHAR(50),
  file_size INT UNSIGNED, file_name LONGTEXT, path VARCHAR(2048), uploaded_at DATETIME(3), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE media_translation (media_id BINARY(16), language_id BINARY(16), title VARCHAR(255), alt LONGTEXT,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (media_id, language_id));

CREATE TABLE property_group (id BINARY(16) PRIMARY KEY, display_type VARCHAR(255), sorting_type VARCHAR(255), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE property_group_translation (property_group_id BINARY(16), language_id BINARY(16), name VARCHAR(255), position INT,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (property_group_id, language_id));
CREATE TABLE property_group_option (id BINARY(16) PRIMARY KEY, property_group_id BINARY(16), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE property_group_option_translation (property_group_option_id BINARY(16), language_id BINARY(16), name VARCHAR(255), position INT,
  created_at DATETIME(3), updated_at DATETIME(3), PRIMARY KEY (property_group_option_id, language_id));

CREATE TABLE custom_field_set (id BINARY(16) PRIMARY KEY, name VARCHAR(255), config JSON, active TINYINT(1) DEFAULT 1, position INT,
  product_id BINARY(16), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE custom_field (id BINARY(16) PRIMARY KEY, name VARCHAR(255), type VARCHAR(255), config JSON, active TINYINT(1) DEFAULT 1,
  set_id BINARY(16), created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE custom_field_set_relation (id BINARY(16) PRIMARY KEY, set_id BINARY(16), entity_name VARCHAR(63), created_at DATETIME(3), updated_at DATETIME(3));

-- plugin tables the program reads and writes (customer-specific prices, B2B contacts)
CREATE TABLE vio_customer_price (id BINARY(16) PRIMARY KEY, customer_id BINARY(16), product_id BINARY(16), product_version_id BINARY(16),
  quantity_start INT, quantity_end INT, price JSON, discount DOUBLE, created_at DATETIME(3), updated_at DATETIME(3));
CREATE TABLE b2b_debtor_contact (id INT PRIMARY KEY AUTO_INCREMENT, auth_id INT, email VARCHAR(255), salutation VARCHAR(255), firstname VARCHAR(255), lastname VARCHAR(255),
  department VARCHAR(255));
