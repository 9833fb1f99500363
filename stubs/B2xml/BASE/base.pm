# Plain stand-in for the XML toolkit's BASE project module. F_MakeB2xmlPMFile copies it into a
# project's .pm with BASE replaced by the project's name, the .pmb's entries after the entry line
# below, and the .pmb's DTD line in place of the return line.
package BASE;

%BASE::elements = (
	'BASE'         => { type => 'para', etag => 'yes', paratype => 'CM' },
);

sub doctype {
    return "BASE PUBLIC \"-//JEPA//DTD BASE 0.9//JA\" \"BASE09.dtd\"";
}

1;
