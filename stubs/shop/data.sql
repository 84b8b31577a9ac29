-- Replacement for the online shop: a small data set for the stand-in shop database (schema.sql).
-- API user: admin / shopware (bcrypt). Integration key: access key SWIASTANDINACCESSKEY00000000001,
-- secret key standin-secret-key (bcrypt). Live version id 0fa91ce3e96a4bc2be4bd9ce752c3425.

SET NAMES utf8mb4;
SET @v   = unhex('0fa91ce3e96a4bc2be4bd9ce752c3425');
SET @now = '2026-12-01 10:00:00.000';
SET @de  = unhex('2fbb5fe2e29a4d70aa5854ce7ce3e20b');
SET @en  = unhex('a0000000000000000000000000000002');

INSERT INTO locale VALUES (unhex('a1000000000000000000000000000001'), 'de-DE', @now, NULL), (unhex('a1000000000000000000000000000002'), 'en-GB', @now, NULL);
INSERT INTO language VALUES (@de, 'Deutsch', unhex('a1000000000000000000000000000001'), NULL, @now, NULL),
  (@en, 'English', unhex('a1000000000000000000000000000002'), NULL, @now, NULL);
INSERT INTO currency VALUES (unhex('b7d2554b0ce847cd82f3ac9bd1c0dfca'), 'EUR', 1, '€', @now, NULL);
INSERT INTO tax VALUES (unhex('a2000000000000000000000000000019'), 19.000, 'Standard rate', @now, NULL),
  (unhex('a2000000000000000000000000000007'), 7.000, 'Reduced rate', @now, NULL);
INSERT INTO rule VALUES (unhex('a3000000000000000000000000000001'), 'Alle Kunden', 100, NULL, @now, NULL);
INSERT INTO customer_group VALUES (unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), 1, @now, NULL);
INSERT INTO customer_group_translation VALUES (unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), @de, 'Standard-Kundengruppe', @now, NULL),
  (unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), @en, 'Standard customer group', @now, NULL);
INSERT INTO category VALUES (unhex('a4000000000000000000000000000001'), @v, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 1, 1, 0, 1, 'page', 1, 'product', @now, NULL);
INSERT INTO category_translation (category_id, category_version_id, language_id, name, created_at) VALUES
  (unhex('a4000000000000000000000000000001'), @v, @de, 'Katalog', @now), (unhex('a4000000000000000000000000000001'), @v, @en, 'Catalogue', @now);
INSERT INTO sales_channel VALUES (unhex('98432def39fc4624b33213a56b8c944d'), @de, unhex('b7d2554b0ce847cd82f3ac9bd1c0dfca'),
  unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), unhex('a4000000000000000000000000000001'), NULL, NULL, 1, @now, NULL);
INSERT INTO sales_channel_translation VALUES (unhex('98432def39fc4624b33213a56b8c944d'), @de, 'Storefront', @now, NULL),
  (unhex('98432def39fc4624b33213a56b8c944d'), @en, 'Storefront', @now, NULL);
INSERT INTO salutation VALUES (unhex('a5000000000000000000000000000001'), 'mr', @now, NULL), (unhex('a5000000000000000000000000000002'), 'mrs', @now, NULL);
INSERT INTO salutation_translation VALUES (unhex('a5000000000000000000000000000001'), @de, 'Herr', 'Sehr geehrter Herr', @now, NULL),
  (unhex('a5000000000000000000000000000002'), @de, 'Frau', 'Sehr geehrte Frau', @now, NULL),
  (unhex('a5000000000000000000000000000001'), @en, 'Mr.', 'Dear Mr.', @now, NULL),
  (unhex('a5000000000000000000000000000002'), @en, 'Mrs.', 'Dear Mrs.', @now, NULL);
INSERT INTO country VALUES (unhex('a6000000000000000000000000000001'), 'DE', 'DEU', 1, 1, 1, @now, NULL),
  (unhex('a6000000000000000000000000000002'), 'AT', 'AUT', 1, 1, 2, @now, NULL),
  (unhex('a6000000000000000000000000000003'), 'CH', 'CHE', 1, 0, 3, @now, NULL);
INSERT INTO country_translation VALUES (unhex('a6000000000000000000000000000001'), @de, 'Deutschland', @now, NULL),
  (unhex('a6000000000000000000000000000002'), @de, 'Österreich', @now, NULL), (unhex('a6000000000000000000000000000003'), @de, 'Schweiz', @now, NULL);
INSERT INTO country_state VALUES (unhex('a6100000000000000000000000000001'), unhex('a6000000000000000000000000000001'), 'DE-BY', 1, @now, NULL);
INSERT INTO country_state_translation VALUES (unhex('a6100000000000000000000000000001'), @de, 'Bayern', @now, NULL);
INSERT INTO payment_method VALUES (unhex('a7000000000000000000000000000001'), 1, @now, NULL), (unhex('a7000000000000000000000000000002'), 1, @now, NULL);
INSERT INTO payment_method_translation VALUES (unhex('a7000000000000000000000000000001'), @de, 'Vorkasse', NULL, @now, NULL),
  (unhex('a7000000000000000000000000000002'), @de, 'Rechnung', NULL, @now, NULL);
INSERT INTO delivery_time VALUES (unhex('a8100000000000000000000000000001'), 1, 3, 'day', @now, NULL);
INSERT INTO delivery_time_translation VALUES (unhex('a8100000000000000000000000000001'), @de, '1-3 Tage', @now, NULL);
INSERT INTO shipping_method VALUES (unhex('a8000000000000000000000000000001'), 1, unhex('a8100000000000000000000000000001'), @now, NULL);
INSERT INTO shipping_method_translation VALUES (unhex('a8000000000000000000000000000001'), @de, 'Standard', @now, NULL);
INSERT INTO unit VALUES (unhex('a9000000000000000000000000000001'), @now, NULL);
INSERT INTO unit_translation VALUES (unhex('a9000000000000000000000000000001'), @de, 'Stk', 'Stück', @now, NULL);
INSERT INTO cms_page VALUES (unhex('aa000000000000000000000000000001'), 'product_list', @now, NULL);
INSERT INTO cms_page_translation VALUES (unhex('aa000000000000000000000000000001'), @de, 'Kategorieseite', @now, NULL);
INSERT INTO system_config VALUES (unhex('ab000000000000000000000000000001'), 'core.update.previousVersion', '{"_value":"6.5.8.0"}', NULL, @now, NULL);
INSERT INTO media_default_folder VALUES (unhex('ac000000000000000000000000000001'), 'product', @now, NULL),
  (unhex('ac000000000000000000000000000002'), 'category', @now, NULL), (unhex('ac000000000000000000000000000003'), 'product_manufacturer', @now, NULL),
  (unhex('ac000000000000000000000000000004'), 'document', @now, NULL);
INSERT INTO media_folder VALUES (unhex('ad000000000000000000000000000001'), NULL, unhex('ac000000000000000000000000000001'), 'Product Media', @now, NULL),
  (unhex('ad000000000000000000000000000002'), NULL, unhex('ac000000000000000000000000000002'), 'Category Media', @now, NULL),
  (unhex('ad000000000000000000000000000003'), NULL, unhex('ac000000000000000000000000000003'), 'Product Manufacturer Media', @now, NULL),
  (unhex('ad000000000000000000000000000004'), NULL, unhex('ac000000000000000000000000000004'), 'Document Media', @now, NULL);
INSERT INTO document_type VALUES (unhex('ae000000000000000000000000000001'), 'invoice', @now, NULL),
  (unhex('ae000000000000000000000000000002'), 'credit_note', @now, NULL), (unhex('ae000000000000000000000000000003'), 'delivery_note', @now, NULL),
  (unhex('ae000000000000000000000000000004'), 'storno', @now, NULL);

-- API user and integration key
INSERT INTO `user` VALUES (unhex('af000000000000000000000000000001'), 'admin', '$2y$10$Ip2.369riOr60b7mnaXBmezpDQOEy9fKtKF.9jXRQgJhdcnm4YTle',
  'Admin', 'Shop', 'admin@shop.localhost', 1, 1, unhex('a1000000000000000000000000000001'), @now, NULL);
INSERT INTO user_access_key VALUES (unhex('af100000000000000000000000000001'), unhex('af000000000000000000000000000001'),
  'SWIASTANDINACCESSKEY00000000001', '$2y$10$naSe/soSFJW4afs8Ts4XeOCJVAnbI.79wmE59worE9uJPArxKoShS', @now, NULL);

-- state machines: order, delivery, transaction
INSERT INTO state_machine VALUES (unhex('b0000000000000000000000000000001'), 'order.state', unhex('b1000000000000000000000000000001'), @now, NULL),
  (unhex('b0000000000000000000000000000002'), 'order_delivery.state', unhex('b2000000000000000000000000000001'), @now, NULL),
  (unhex('b0000000000000000000000000000003'), 'order_transaction.state', unhex('b3000000000000000000000000000001'), @now, NULL);
INSERT INTO state_machine_state (id, technical_name, state_machine_id, created_at) VALUES
  (unhex('b1000000000000000000000000000001'), 'open', unhex('b0000000000000000000000000000001'), @now),
  (unhex('b1000000000000000000000000000002'), 'in_progress', unhex('b0000000000000000000000000000001'), @now),
  (unhex('b1000000000000000000000000000003'), 'completed', unhex('b0000000000000000000000000000001'), @now),
  (unhex('b1000000000000000000000000000004'), 'cancelled', unhex('b0000000000000000000000000000001'), @now),
  (unhex('b2000000000000000000000000000001'), 'open', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b2000000000000000000000000000002'), 'shipped', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b2000000000000000000000000000003'), 'shipped_partially', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b2000000000000000000000000000004'), 'returned', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b2000000000000000000000000000005'), 'returned_partially', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b2000000000000000000000000000006'), 'cancelled', unhex('b0000000000000000000000000000002'), @now),
  (unhex('b3000000000000000000000000000001'), 'open', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000002'), 'in_progress', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000003'), 'paid', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000004'), 'paid_partially', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000005'), 'authorized', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000006'), 'cancelled', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000007'), 'refunded', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000008'), 'refunded_partially', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b3000000000000000000000000000009'), 'reminded', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b300000000000000000000000000000a'), 'failed', unhex('b0000000000000000000000000000003'), @now),
  (unhex('b300000000000000000000000000000b'), 'chargeback', unhex('b0000000000000000000000000000003'), @now);
INSERT INTO state_machine_state_translation (state_machine_state_id, language_id, name, created_at)
  SELECT id, @de, CASE technical_name WHEN 'open' THEN 'Offen' WHEN 'in_progress' THEN 'In Bearbeitung' WHEN 'completed' THEN 'Abgeschlossen'
    WHEN 'cancelled' THEN 'Abgebrochen' WHEN 'shipped' THEN 'Versandt' WHEN 'shipped_partially' THEN 'Teilweise versandt'
    WHEN 'returned' THEN 'Retour' WHEN 'returned_partially' THEN 'Teilretour' WHEN 'paid' THEN 'Bezahlt'
    WHEN 'paid_partially' THEN 'Teilweise bezahlt' WHEN 'authorized' THEN 'Autorisiert' WHEN 'refunded' THEN 'Erstattet'
    WHEN 'refunded_partially' THEN 'Teilweise erstattet' WHEN 'reminded' THEN 'Erinnert' WHEN 'failed' THEN 'Fehlgeschlagen'
    ELSE 'Rückbuchung' END, @now FROM state_machine_state;

-- products
INSERT INTO product (id, version_id, tax_id, tax, product_number, stock, available_stock, available, active, min_purchase, purchase_steps,
  price, delivery_time_id, deliveryTime, unit_id, unit, created_at, updated_at) VALUES
  (unhex('c0000000000000000000000000000001'), @v, unhex('a2000000000000000000000000000019'), unhex('a2000000000000000000000000000019'), 'A-100', 50, 50, 1, 1, 1, 1,
   '{"cb7d2554b0ce847cd82f3ac9bd1c0dfca": {"net": 16.8067, "gross": 20, "linked": true, "currencyId": "b7d2554b0ce847cd82f3ac9bd1c0dfca"}}',
   unhex('a8100000000000000000000000000001'), unhex('a8100000000000000000000000000001'), unhex('a9000000000000000000000000000001'), unhex('a9000000000000000000000000000001'), @now, @now),
  (unhex('c0000000000000000000000000000002'), @v, unhex('a2000000000000000000000000000007'), unhex('a2000000000000000000000000000007'), 'A-200', 10, 10, 1, 1, 1, 1,
   '{"cb7d2554b0ce847cd82f3ac9bd1c0dfca": {"net": 9.3458, "gross": 10, "linked": true, "currencyId": "b7d2554b0ce847cd82f3ac9bd1c0dfca"}}',
   unhex('a8100000000000000000000000000001'), unhex('a8100000000000000000000000000001'), unhex('a9000000000000000000000000000001'), unhex('a9000000000000000000000000000001'), @now, @now);
INSERT INTO product_translation (product_id, product_version_id, language_id, name, created_at) VALUES
  (unhex('c0000000000000000000000000000001'), @v, @de, 'Kaffeetasse', @now), (unhex('c0000000000000000000000000000002'), @v, @de, 'Teebeutel', @now);
INSERT INTO product_visibility VALUES (unhex('c1000000000000000000000000000001'), unhex('c0000000000000000000000000000001'), @v, unhex('98432def39fc4624b33213a56b8c944d'), 30, @now, NULL),
  (unhex('c1000000000000000000000000000002'), unhex('c0000000000000000000000000000002'), @v, unhex('98432def39fc4624b33213a56b8c944d'), 30, @now, NULL);

-- customers with addresses
INSERT INTO customer VALUES
  (unhex('d0000000000000000000000000000001'), unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), unhex('a7000000000000000000000000000001'), unhex('98432def39fc4624b33213a56b8c944d'),
   @de, unhex('d1000000000000000000000000000001'), unhex('d1000000000000000000000000000001'), '10001', unhex('a5000000000000000000000000000001'),
   'Max', 'Mustermann', NULL, 'max@example.test', NULL, NULL, 1, 0, '2026-12-01 09:00:00', '2026-12-02 09:00:00', NULL, NULL, @now, NULL),
  (unhex('d0000000000000000000000000000002'), unhex('cfbd5018d38d41d8adca10d94fc8bdd6'), unhex('a7000000000000000000000000000002'), unhex('98432def39fc4624b33213a56b8c944d'),
   @de, unhex('d1000000000000000000000000000002'), unhex('d1000000000000000000000000000003'), '10002', unhex('a5000000000000000000000000000002'),
   'Erika', 'Musterfrau', 'Muster GmbH', 'erika@example.test', NULL, '["DE123456789"]', 1, 0, '2026-12-01 09:30:00', NULL, NULL, NULL, @now, NULL);
INSERT INTO customer_address (id, customer_id, country_id, country_state_id, salutation_id, company, first_name, last_name, street, zipcode, city, phone_number, created_at) VALUES
  (unhex('d1000000000000000000000000000001'), unhex('d0000000000000000000000000000001'), unhex('a6000000000000000000000000000001'), unhex('a6100000000000000000000000000001'),
   unhex('a5000000000000000000000000000001'), NULL, 'Max', 'Mustermann', 'Hauptstraße 1', '80331', 'München', '089 123456', @now),
  (unhex('d1000000000000000000000000000002'), unhex('d0000000000000000000000000000002'), unhex('a6000000000000000000000000000001'), NULL,
   unhex('a5000000000000000000000000000002'), 'Muster GmbH', 'Erika', 'Musterfrau', 'Industrieweg 5', '50667', 'Köln', NULL, @now),
  (unhex('d1000000000000000000000000000003'), unhex('d0000000000000000000000000000002'), unhex('a6000000000000000000000000000002'), NULL,
   unhex('a5000000000000000000000000000002'), 'Muster GmbH', 'Erika', 'Musterfrau', 'Lagerstraße 9', '1010', 'Wien', NULL, @now);

-- two orders: 10000 (customer 1, one line, open/open/open), 10001 (customer 2, two lines, paid)
INSERT INTO `order` (id, version_id, state_id, order_number, currency_id, language_id, currency_factor, sales_channel_id, billing_address_id,
  billing_address_version_id, primary_order_transaction_id, primary_order_transaction_version_id, order_date_time, order_date, price,
  amount_total, amount_net, position_price, tax_status, shipping_costs, shipping_total, deep_link_code, customer_comment, created_at) VALUES
  (unhex('e0000000000000000000000000000001'), @v, unhex('b1000000000000000000000000000001'), '10000', unhex('b7d2554b0ce847cd82f3ac9bd1c0dfca'), @de, 1,
   unhex('98432def39fc4624b33213a56b8c944d'), unhex('e1000000000000000000000000000001'), @v, unhex('e4000000000000000000000000000001'), @v,
   '2026-12-03 12:00:00', '2026-12-03', '{"netPrice": 37.82, "totalPrice": 45.0, "taxStatus": "gross"}', 45.0, 37.82, 40.0, 'gross',
   '{"unitPrice": 5.0, "totalPrice": 5.0, "quantity": 1}', 5.0, 'dl000000000000000000000000000001', 'Bitte klingeln', '2026-12-03 12:00:00'),
  (unhex('e0000000000000000000000000000002'), @v, unhex('b1000000000000000000000000000001'), '10001', unhex('b7d2554b0ce847cd82f3ac9bd1c0dfca'), @de, 1,
   unhex('98432def39fc4624b33213a56b8c944d'), unhex('e1000000000000000000000000000002'), @v, unhex('e4000000000000000000000000000002'), @v,
   '2026-12-04 15:30:00', '2026-12-04', '{"netPrice": 31.03, "totalPrice": 35.0, "taxStatus": "gross"}', 35.0, 31.03, 30.0, 'gross',
   '{"unitPrice": 5.0, "totalPrice": 5.0, "quantity": 1}', 5.0, 'dl000000000000000000000000000002', NULL, '2026-12-04 15:30:00');
INSERT INTO order_customer (id, version_id, customer_id, order_id, order_version_id, email, salutation_id, first_name, last_name, company,
  customer_number, remote_address, created_at) VALUES
  (unhex('e2000000000000000000000000000001'), @v, unhex('d0000000000000000000000000000001'), unhex('e0000000000000000000000000000001'), @v,
   'max@example.test', unhex('a5000000000000000000000000000001'), 'Max', 'Mustermann', NULL, '10001', '127.0.0.1', '2026-12-03 12:00:00'),
  (unhex('e2000000000000000000000000000002'), @v, unhex('d0000000000000000000000000000002'), unhex('e0000000000000000000000000000002'), @v,
   'erika@example.test', unhex('a5000000000000000000000000000002'), 'Erika', 'Musterfrau', 'Muster GmbH', '10002', '127.0.0.1', '2026-12-04 15:30:00');
INSERT INTO order_address (id, version_id, country_id, country_state_id, order_id, order_version_id, salutation_id, first_name, last_name,
  street, zipcode, city, company, phone_number, created_at) VALUES
  (unhex('e1000000000000000000000000000001'), @v, unhex('a6000000000000000000000000000001'), unhex('a6100000000000000000000000000001'),
   unhex('e0000000000000000000000000000001'), @v, unhex('a5000000000000000000000000000001'), 'Max', 'Mustermann', 'Hauptstraße 1', '80331', 'München', NULL, '089 123456', '2026-12-03 12:00:00'),
  (unhex('e1000000000000000000000000000002'), @v, unhex('a6000000000000000000000000000001'), NULL,
   unhex('e0000000000000000000000000000002'), @v, unhex('a5000000000000000000000000000002'), 'Erika', 'Musterfrau', 'Industrieweg 5', '50667', 'Köln', 'Muster GmbH', NULL, '2026-12-04 15:30:00'),
  (unhex('e1000000000000000000000000000003'), @v, unhex('a6000000000000000000000000000002'), NULL,
   unhex('e0000000000000000000000000000002'), @v, unhex('a5000000000000000000000000000002'), 'Erika', 'Musterfrau', 'Lagerstraße 9', '1010', 'Wien', 'Muster GmbH', NULL, '2026-12-04 15:30:00');
INSERT INTO order_delivery (id, version_id, order_id, order_version_id, state_id, shipping_order_address_id, shipping_order_address_version_id,
  shipping_method_id, tracking_codes, shipping_date_earliest, shipping_date_latest, shipping_costs, position, created_at) VALUES
  (unhex('e3000000000000000000000000000001'), @v, unhex('e0000000000000000000000000000001'), @v, unhex('b2000000000000000000000000000001'),
   unhex('e1000000000000000000000000000001'), @v, unhex('a8000000000000000000000000000001'), '[]', '2026-12-04', '2026-12-06', '{"unitPrice": 5.0, "totalPrice": 5.0, "quantity": 1}', 1, '2026-12-03 12:00:00'),
  (unhex('e3000000000000000000000000000002'), @v, unhex('e0000000000000000000000000000002'), @v, unhex('b2000000000000000000000000000001'),
   unhex('e1000000000000000000000000000003'), @v, unhex('a8000000000000000000000000000001'), '[]', '2026-12-05', '2026-12-07', '{"unitPrice": 5.0, "totalPrice": 5.0, "quantity": 1}', 1, '2026-12-04 15:30:00');
INSERT INTO order_transaction (id, version_id, order_id, order_version_id, state_id, payment_method_id, amount, created_at, updated_at) VALUES
  (unhex('e4000000000000000000000000000001'), @v, unhex('e0000000000000000000000000000001'), @v, unhex('b3000000000000000000000000000001'),
   unhex('a7000000000000000000000000000001'), '{"unitPrice": 45.0, "totalPrice": 45.0, "quantity": 1}', '2026-12-03 12:00:00', NULL),
  (unhex('e4000000000000000000000000000002'), @v, unhex('e0000000000000000000000000000002'), @v, unhex('b3000000000000000000000000000003'),
   unhex('a7000000000000000000000000000002'), '{"unitPrice": 35.0, "totalPrice": 35.0, "quantity": 1}', '2026-12-04 15:30:00', '2026-12-04 16:00:00');
INSERT INTO order_line_item (id, version_id, order_id, order_version_id, product_id, product_version_id, identifier, referenced_id, label,
  quantity, unit_price, total_price, type, payload, price, removable, stackable, good, position, created_at) VALUES
  (unhex('e5000000000000000000000000000001'), @v, unhex('e0000000000000000000000000000001'), @v, unhex('c0000000000000000000000000000001'), @v,
   'c0000000000000000000000000000001', 'c0000000000000000000000000000001', 'Kaffeetasse', 2, 20.0, 40.0, 'product',
   '{"productNumber": "A-100", "taxId": "a2000000000000000000000000000019"}', '{"unitPrice": 20.0, "totalPrice": 40.0, "quantity": 2}', 1, 1, 1, 1, '2026-12-03 12:00:00'),
  (unhex('e5000000000000000000000000000002'), @v, unhex('e0000000000000000000000000000002'), @v, unhex('c0000000000000000000000000000001'), @v,
   'c0000000000000000000000000000001', 'c0000000000000000000000000000001', 'Kaffeetasse', 1, 20.0, 20.0, 'product',
   '{"productNumber": "A-100", "taxId": "a2000000000000000000000000000019"}', '{"unitPrice": 20.0, "totalPrice": 20.0, "quantity": 1}', 1, 1, 1, 1, '2026-12-04 15:30:00'),
  (unhex('e5000000000000000000000000000003'), @v, unhex('e0000000000000000000000000000002'), @v, unhex('c0000000000000000000000000000002'), @v,
   'c0000000000000000000000000000002', 'c0000000000000000000000000000002', 'Teebeutel', 1, 10.0, 10.0, 'product',
   '{"productNumber": "A-200", "taxId": "a2000000000000000000000000000007"}', '{"unitPrice": 10.0, "totalPrice": 10.0, "quantity": 1}', 1, 1, 1, 2, '2026-12-04 15:30:00');

-- B2B contacts of Muster GmbH (the B2B plugin's debtor contacts; auth_id is what the default auth id lookup offers)
INSERT INTO b2b_debtor_contact (auth_id, email, salutation, firstname, lastname, department) VALUES
  (1, 'erika@example.test', 'ms', 'Erika', 'Musterfrau', 'Einkauf'),
  (2, 'lager@example.test', 'mr', 'Lars', 'Lager', 'Lager');
