-- Rows the example's form needs: captions, icons and the rights of user "demo" on FRM_EXAMPLE
INSERT INTO control_text (name, vn_text, en_text, file1, file2) VALUES
    ('btnAdd', 'Thêm', 'Add', 'Add.ico', NULL),
    ('btnEdit', 'Sửa', 'Edit', 'Edit.ico', NULL),
    ('btnDelete', 'Xóa', 'Delete', 'Delete.ico', NULL),
    ('btnPrint', 'In', 'Print', 'Print.ico', NULL),
    ('grpInfo', 'Thông tin khách hàng', 'Customer', NULL, NULL),
    ('lblName', 'Tên khách hàng', 'Customer name', NULL, NULL),
    ('colCode', 'Mã', 'Code', NULL, NULL),
    ('colName', 'Tên', 'Name', NULL, NULL)
ON CONFLICT DO NOTHING;
INSERT INTO rights (right_value, is_add, is_edit, is_delete, is_print) VALUES (1, true, true, false, false)
ON CONFLICT DO NOTHING;
INSERT INTO authorities (user_id, item_id, right_value) VALUES ('demo', 'FRM_EXAMPLE', 1)
ON CONFLICT DO NOTHING;
