# Plain stand-in for the XML toolkit's converter, which can't be had here. Called by the batch files
# in the temp folder as: MCB2-conv.pl project mode project input output, with mode
#   P1I  XML -> .ot1: the root's start tag as written, each element below it on a line of its own
#        (its lines joined into one), and the root's end tag
#   P2I  .ot1 -> tagged text: a paragraph element (type 'para' in the project's .pm) loses its end tag
#   P2E  tagged text -> .ot2: a paragraph element gets its end tag back
#   P1E  .ot2 -> XML: the lines under an XML declaration
# Where a file is missing or the input can't be converted, it writes the reason into b2xml_err.txt.
use strict;

my ($project, $mode, undef, $input, $output) = @ARGV;
# An element's name as XML allows it; the files are read as bytes, so a byte over 0x7F is a part of
# a name's character.
my $name = qr/[A-Za-z_:\x80-\xFF][-.0-9A-Za-z_:\x80-\xFF]*+/;

sub fail {
    open(my $err, '>>', 'b2xml_err.txt');
    print $err "@_\n";
    close($err);
    exit 1;
}

open(my $pm, '<', "$project/$project.pm") or fail("$project/$project.pm is missing.");
my %para = map { /'([^']+)'\s*=>\s*\{\s*type\s*=>\s*'para'/ ? ($1 => 1) : () } <$pm>;
close($pm);

open(my $in, '<', $input) or fail("$input is missing.");
my $text = join('', <$in>);
close($in);
$text =~ s/^\xEF\xBB\xBF//;

my @lines;
if ($mode eq 'P1I') {
    $text =~ s/<\?.*?\?>|<!--.*?-->|<!DOCTYPE[^>]*>//gs;
    $text =~ /^\s*(<($name)[^>]*>)(.*)<\/\2>\s*$/s or fail("$input is not an XML document.");
    my ($root, $body) = ($2, $3);
    push @lines, $1;
    while ($body =~ /\G\s*(<($name)[^>]*>.*?<\/\2>|<$name[^>]*\/>)/gcs) {
        (my $element = $1) =~ s/\r?\n//g;
        push @lines, $element;
    }
    $body =~ /\G\s*$/gc or fail("$input: text outside the elements of <$root>.");
    push @lines, "</$root>";
} elsif ($mode eq 'P2I' || $mode eq 'P2E') {
    for (split(/\r?\n/, $text)) {
        my $element = /^<($name)/ ? $1 : '';
        if ($para{$element}) {
            s/<\/\Q$element\E>$// if $mode eq 'P2I';
            $_ .= "</$element>" if $mode eq 'P2E' && !/<\/\Q$element\E>$/;
        }
        push @lines, $_;
    }
} elsif ($mode eq 'P1E') {
    @lines = ('<?xml version="1.0" encoding="Shift_JIS"?>', split(/\r?\n/, $text));
} else {
    fail("unknown mode $mode.");
}

open(my $out, '>', $output) or fail("$output can't be written.");
print $out map { "$_\r\n" } @lines;
close($out);
